' Stand-in for the framework's data-access classes, which no registry serves. Only the members that
' the library calls are here. DAComCon runs a stored procedure through System.Data.SqlClient on the
' connection string that CBS_Config reads from the calling application's .config.
Imports System.Data.SqlClient

Namespace TTDataAccess.FRW.TTDataAccess

Public Class DataAccess
    Public Property propDBType As Integer
End Class

Public Class DAComCon
    ''' <summary>
    ''' Runs the stored procedure spName with colParam's values, in order, as its parameters and
    ''' returns its result sets.
    ''' </summary>
    Public Function FuncSPRtnDS(ByVal strunqid As String, ByVal spName As String, Optional ByVal colParam As Collection = Nothing) As DataSet
        Dim ds As New DataSet
        Using cn As New SqlConnection(New WELNONOFRW.FRW.CBS_Config.CBS_Config().GetCnStr())
            Dim cmd As New SqlCommand(spName, cn)
            cmd.CommandType = CommandType.StoredProcedure
            If colParam IsNot Nothing Then
                For i As Integer = 1 To colParam.Count
                    cmd.Parameters.AddWithValue("@p" & i, colParam(i))
                Next
            End If
            Dim adpt As New SqlDataAdapter(cmd)
            adpt.Fill(ds)
        End Using
        Return ds
    End Function
End Class

End Namespace
