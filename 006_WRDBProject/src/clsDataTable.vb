Imports System.Data.Common

''' <summary>
''' Fills a standard WRDB data table of a project inside one transaction: New (re)creates the table
''' empty and opens the transaction, InsertRecordFast adds a record through one prepared parameter
''' command, and Close commits or rolls back. Close may be called again; later calls do nothing.
''' </summary>
Public Class clsDataTable

    Public Enum enumEndTransaction
        Commit
        Cancel
        RollbackAndClose
    End Enum

    ''' <summary>Columns written, in the order of clsDataRecord.Values</summary>
    Private Shared ReadOnly Fields() As String = {"Station_ID", "PCode", "Date_Time", "Result", "RCode", "CCode", "Agency", "LEW_Pct", "Depth_M",
                                                  "LCode", "SCode", "QCode", "Validated", "Track_ID"}
    Private Project As clsProject
    Private TableName As String
    Private Trans As DbTransaction
    Private Cmd As DbCommand

    Public Sub New(ByVal Project As clsProject, ByVal TableName As String)
        Me.Project = Project
        Me.TableName = TableName
        Project.CreateTable(TableName)
        With Project.DB
            .OpenConnection()
            Trans = .Connection.BeginTransaction
            Cmd = .Connection.CreateCommand
            Cmd.Transaction = Trans
            Dim names As New List(Of String)
            For Each fld As String In Fields
                Dim p As DbParameter = Cmd.CreateParameter
                p.ParameterName = .ParameterName(fld)
                Cmd.Parameters.Add(p)
                names.Add(p.ParameterName)
            Next
            Cmd.CommandText = String.Format("INSERT INTO {0} ({1}) VALUES ({2})", .FullTableName(TableName), String.Join(",", Fields), String.Join(",", names))
        End With
    End Sub

    Public Sub InsertRecordFast(ByVal Record As clsDataRecord)
        Dim v() As Object = Record.Values
        For i As Integer = 0 To v.Length - 1
            Cmd.Parameters(i).Value = IIf(v(i) Is Nothing, DBNull.Value, v(i))
        Next
        Cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>Ends the transaction and closes the connection. After a Commit, UpdateTimeStamp stamps Create_Update on the new records (permanent tables).</summary>
    Public Sub Close(ByVal EndTransaction As enumEndTransaction, ByVal UpdateTimeStamp As Boolean)
        If Trans Is Nothing Then Exit Sub
        If EndTransaction = enumEndTransaction.Commit Then Trans.Commit() Else Trans.Rollback()
        Trans.Dispose()
        Trans = Nothing
        Cmd.Dispose()
        Project.DB.CloseConnection()
        If EndTransaction = enumEndTransaction.Commit AndAlso UpdateTimeStamp Then Project.DB.UpdateRecordTimeStamp(TableName)
    End Sub

End Class
