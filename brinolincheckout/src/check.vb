Option Explicit On
Imports System.Data.SqlClient
''' <summary>
''' Answers two yes/no questions: whether a string is non-empty, and whether the stored procedure
''' sp_checkuser returns a row for a user name.
''' </summary>
Public Class check
    Function isload(ByVal a As String)
        ' In VB, Nothing compares equal to "", so Nothing also gives False.
        If a <> "" Then
            Return True
        Else
            Return False
        End If
    End Function
    Function checkuser(ByVal name As String)
        Dim dc As New brinolin.data.dataconnection
        dc.datac()
        Dim sa1 As New SqlCommand("sp_checkuser", dc.conn)
        sa1.CommandType = CommandType.StoredProcedure
        Dim para As SqlParameter = sa1.Parameters.Add("@username", SqlDbType.VarChar, 40)
        para.Value = name
        Dim dr1 As SqlDataReader = sa1.ExecuteReader
        ' True when the procedure returns at least one row, so only the row's presence matters.
        checkuser = dr1.Read
        dc.conn.Close()
    End Function

End Class
