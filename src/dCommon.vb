Option Strict Off
Option Explicit On

Public Class dCommon
    'Connection String to connect to a db
    Dim Conn As System.Data.OleDb.OleDbConnection
    Dim ConnectStr

    Sub New()
        ConnectStr = "Provider=SQLOLEDB.1;Persist Security Info=False;User ID=" & System.Configuration.ConfigurationSettings.AppSettings("USERID") & _
                        ";Password=" & System.Configuration.ConfigurationSettings.AppSettings("PASSWORD") & ";Initial Catalog=" & _
                        System.Configuration.ConfigurationSettings.AppSettings("DATABASE") & ";Data Source=" & System.Configuration.ConfigurationSettings.AppSettings("DATABASESERVER") & ""


    End Sub


    '************** Support for Transaction Processing *****************
    Private Sub ConnOpen()
        Try

            If Conn Is Nothing Then
                Conn = New System.Data.OleDb.OleDbConnection
            End If

            If Conn.State = ConnectionState.Open Then
                Conn.Close()
            End If
            Conn.ConnectionString = ConnectStr
            Conn.Open()

        Catch ex As Exception
            'Throw an error here
            Throw ex

        End Try
    End Sub
    Private Sub ConnClose()

        Try
            If Conn IsNot Nothing Then
                If Conn.State = ConnectionState.Open Then
                    Conn.Close()
                End If
            End If
        Catch ex As Exception
            'Throw an Error here
            Throw ex

        End Try
    End Sub
    '************************************************************************
    ' INPUTS : TableName - The Table which is to be Opened (Optional)
    '          strQuery - The Query that is to be Performed
    '          dSet     - Pass the Dataset for Retrive
    '********** Common Function to Open a Data Set ***************
    Function OpenDataSet(ByVal TableName As String, ByVal strQuery As String, Optional ByVal dSet As System.Data.DataSet = Nothing, Optional ByVal ConnType As String = "Oracle") As System.Data.DataSet
        Dim odptr As System.Data.OleDb.OleDbDataAdapter
        Dim dTbl As System.Data.DataTable

        Try

            If dSet Is Nothing Then
                dSet = New System.Data.DataSet
            End If

            'Remove Any Existing Table with the Same Name
            If Not (TableName.Trim = "") Then
                If dSet.Tables.Count > 0 Then
                    For Each dTbl In dSet.Tables
                        If dTbl.TableName = TableName Then
                            dSet.Tables.Remove(dTbl.TableName)
                            Exit For
                        End If
                    Next
                End If
            End If

            ConnOpen()

            'Updated for Standard ADO.Net
            odptr = New System.Data.OleDb.OleDbDataAdapter(strQuery, Conn)  'Retrieve Table Structure
            If Not (TableName.Trim = "") Then
                odptr.Fill(dSet, TableName)    'Retrieve Data and Fill
            Else
                odptr.Fill(dSet)    'Retrieve Data and Fill
            End If

            Return dSet

        Catch ex As Exception
            'Throw an error here
            Throw ex

        Finally
            dTbl = Nothing
            odptr = Nothing
            ConnClose()
        End Try
    End Function
    Function OpenDataSet(ByVal strQuery As String, Optional ByVal dSet As System.Data.DataSet = Nothing) As System.Data.DataSet
        Dim odptr As System.Data.OleDb.OleDbDataAdapter

        Try

            If dSet Is Nothing Then
                dSet = New System.Data.DataSet
            End If

            ConnOpen()
            odptr = New System.Data.OleDb.OleDbDataAdapter(strQuery, Conn)  'Retrieve Table Structure
            odptr.Fill(dSet)    'Retrieve Data and Fill

            Return dSet

        Catch ex As Exception
            'Throw an Error here
            Throw ex

        Finally
            odptr = Nothing
            ConnClose()
        End Try
    End Function


    '********** Common Function to Update the Data from a Given Dataset
    Function UpdateDataSet(ByVal dSet As DataSet, Optional ByVal strQuery As String = "") As DataSet
        Dim oCmdBuilder As OleDb.OleDbCommandBuilder
        Dim oDAdapter As OleDb.OleDbDataAdapter
        Dim dTbl As DataTable
        Dim strSql As String
        Dim TmpTableName As String

        Try

            ConnOpen()

            If strQuery.Trim <> String.Empty Then
                strSql = strQuery
                'Retrive the Table Schema
                oDAdapter = New OleDb.OleDbDataAdapter(strSql, Conn)
                oCmdBuilder = New OleDb.OleDbCommandBuilder(oDAdapter)
                'Update the Table with the Changes
                oDAdapter.Update(dSet.Tables(0))
            Else
                'Loop through each Table in the DataSet
                'Note - In order for this to work the DataTableName in DataSet should Match with the DB Table Name
                For Each dTbl In dSet.Tables
                    TmpTableName = dTbl.TableName
                    'Retrive the Table Schema from database in order to Update and save to Data base
                    strSql = "Select * From " & TmpTableName
                    oDAdapter = New OleDb.OleDbDataAdapter(strSql, Conn)
                    oCmdBuilder = New OleDb.OleDbCommandBuilder(oDAdapter)
                    oDAdapter.Update(dSet, TmpTableName)
                Next dTbl

            End If

            Return dSet

        Catch ex As Exception
            'Throw an error here
            Throw ex

        Finally
            dTbl = Nothing
            oCmdBuilder = Nothing
            oDAdapter = Nothing
            ConnClose()
        End Try
    End Function
    '********** Common Function to Update the Data from a Given DataTable
    Function UpdateDataTable(ByVal dTbl As DataTable, Optional ByVal strQuery As String = "") As DataTable
        Dim oCmdBuilder As OleDb.OleDbCommandBuilder
        Dim oDAdapter As OleDb.OleDbDataAdapter
        Dim TmpTableName As String
        Dim strSql As String

        Try

            ConnOpen()

            If strQuery.Trim <> String.Empty Then
                strSql = strQuery
            Else
                TmpTableName = dTbl.TableName
                strSql = "Select * From " & TmpTableName
            End If

            'Retrive the Table Schema from database in order to Update and save to Data base
            oDAdapter = New OleDb.OleDbDataAdapter(strSql, Conn)
            oCmdBuilder = New OleDb.OleDbCommandBuilder(oDAdapter)
            oDAdapter.Update(dTbl)

            Return dTbl

        Catch ex As Exception
            'Throw an Error here
            Throw ex

        Finally
            oCmdBuilder = Nothing
            oDAdapter = Nothing
            ConnClose()
        End Try
    End Function
    Function ExecuteScalar(ByVal SqlStr As String) As String
        Dim OleDbComm As OleDb.OleDbCommand
        Try


            Dim Rslt As Object
            ConnOpen()
            OleDbComm = New OleDb.OleDbCommand(SqlStr, Conn)
            Rslt = OleDbComm.ExecuteScalar()
            If IsDBNull(Rslt) Then Rslt = Nothing
            Return Rslt
        Catch ex As Exception
            Throw ex
        Finally
            OleDbComm = Nothing
            ConnClose()
        End Try
    End Function
    Function ExecuteQuery(ByVal strQuery As String) As Integer
        Dim oledbComm As OleDb.OleDbCommand

        Try

            Dim intRowsAffected As Integer

            ConnOpen()
            'Set the Ole Command Object to hold the Query
            oledbComm = New OleDb.OleDbCommand(strQuery, Conn)
            'Execute the Query
            intRowsAffected = oledbComm.ExecuteNonQuery()
            'Return the number of Rows Affected
            Return intRowsAffected

        Catch Ex As Exception
            'Throw an error here
            Throw Ex

        Finally
            oledbComm = Nothing
            ConnClose()
        End Try
    End Function
    '*********************************************************************
    ' INPUTS : SqlStr - The Query to retrieve the Records
    ' Purpose: Mark all the rows in the DataSet as "Deleted". The same gets updated
    '          to the Data Base upon Update of the DataSet
    ' Note : CAUTION This Needs to be used with Extreme Care espcially when used with 
    '        Single Tables or DataSets having Single Tables
    '********** Common Function to Delete from Database *************
    Function DeleteRecord(ByVal SqlStr As String) As Boolean
        Dim dRow As DataRow
        Dim dSet As DataSet


        Try
            dSet = OpenDataSet(SqlStr)

            If dSet.Tables(0).Rows.Count <> 0 Then
                For Each dRow In dSet.Tables(0).Rows
                    dRow.Delete()
                Next
                UpdateDataSet(dSet, SqlStr)

            End If
            DeleteRecord = True
            'Returns a Flag Indicating Wheather all the Data is Deleted
            Return DeleteRecord

        Catch ex As Exception
            'Throw an Error here
            Throw ex

        Finally
            dSet = Nothing
            ConnClose()
        End Try
    End Function
    '************************************************************
    'Purpose: Delete a Record
    'Inputs : SqlStr - SQL used to Delete the Data
    'Returns: True of Successful and False if Not
    '*********** Common Function to Delete from Database *********
    Function DeleteRecords(ByVal SqlStr As String) As Boolean
        Dim oledbComm As OleDb.OleDbCommand = New OleDb.OleDbCommand

        Try
            ConnOpen()

            oledbComm.CommandText = SqlStr
            oledbComm.Connection = Conn
            oledbComm.CommandType = CommandType.Text
            oledbComm.ExecuteNonQuery()
            Return True


        Catch Ex As Exception
            'Throw an error here
            Throw Ex

        Finally
            oledbComm = Nothing
            ConnClose()
        End Try
    End Function
    '*************************************************************
    'Purpose: 
    'This function reads the value of last generated auto number for the given table name and returns the
    'next value to be assigned
    'Inputs     : TableName - The Table for which the Next Auto No. s to ge Fetched
    '           : FieldName - The Field on which the Auto Increment is Applied
    'Returns    : NextAutoNo - The Next Auto Number
    'Date       : 7th Dec. 2003
    'Summary    : Common Class Function to Retrieve the Next Generated Value for a Given 
    '             Table and Column
    '*************************************************************  
    Function GetNextAutoNo(ByVal TableName As String, ByVal FieldName As String) As Integer
        Dim dSet As DataSet
        Dim strQuery As String

        Try

            strQuery = "Select Max(" & FieldName & ") As AutoNo From " & TableName
            dSet = OpenDataSet(TableName, strQuery)

            If dSet.Tables(0).Rows(0).IsNull(0) Then
                Return 1
            End If
            'Increment last found Count by 1 in order to 
            'arrive at the next available ID
            Return (dSet.Tables(0).Rows(0).Item("AutoNo") + 1)

        Catch ex As Exception
            'Throw an Error here
            Throw ex

        Finally
            dSet = Nothing
        End Try

    End Function
    'Get the Row Count in a Given Table
    Function GetRecordCount(ByVal TableName As String, ByVal FieldName As String, Optional ByVal WhereCondition As String = "") As Integer
        Dim strSQL As String
        Dim dTable As DataTable

        If WhereCondition.Trim = String.Empty Then
            strSQL = "Select Count(" & FieldName & ") from " & TableName
        Else
            strSQL = "Select Count(" & FieldName & ") from " & TableName & " Where " & WhereCondition
        End If

        dTable = OpenDataSet("", strSQL).Tables(0)

        Return CInt(dTable.Rows(0)(0))

    End Function
    'Purpose : Returns the Structure of a Table without any Data
    'Inputs  : Name of the Table
    'Returns : Empty Table
    Function GetEmptyTable(ByVal mTableName As String) As System.Data.DataTable
        Dim strSQL As String

        Try
            strSQL = " select * from " & mTableName & " where 1=2"
            ConnOpen()
            GetEmptyTable = OpenDataSet(mTableName, strSQL).Tables(mTableName)


        Catch ex As Exception
            Throw ex
        Finally
            ConnClose()
        End Try
    End Function


End Class
