' Gives access to branch data through two routes. FnGetBranch goes through the transaction helper
' and returns a flag-plus-XML string array, while ExecuteDataset opens its own SqlClient
' connection and returns a raw DataSet. ExecuteDataset depends on P_CnStr, which only FnInitComp
' sets, so FnInitComp has to be called first on the same instance.
Imports WELNONOFRW.FRW
Imports TTDataAccess.FRW

Namespace DAL_BRS
Public Class DAL_InwardClearingEntry  : Inherits MarshalByRefObject
    Dim P_CnStr As String
    Dim P_strType As String
    Dim p_Result As Integer
    Dim dataread As SqlClient.SqlDataReader
    Dim intResult As Integer
    Dim StrRet(2) As String
    Dim StrLclRet(2) As String
    Dim intRet As Integer
    Dim DSObj As DataSet
    Dim colParam As Collection
    Dim colparamName As Collection
    Dim cnSQL As SqlClient.SqlConnection = New SqlClient.SqlConnection
    Dim Coln() As Collection
    Dim DS As DataSet = New DataSet
    Private _ScrXmlSchema As String
    Dim strerrmsg As String
    Dim strmsgparam1, strmsgparam2 As String
    Dim strerrmsg1 As String
    Dim objBConfg As CBS_Config.CBS_Config = New CBS_Config.CBS_Config
    Dim objXMLMsg As TTXMLMessage.clsXMLMessage = New TTXMLMessage.clsXMLMessage
    Dim objTheDll As TTDeveloper.StrManip = New TTDeveloper.StrManip
    Dim objdb As TTDataAccess.FRW.TTDataAccess.DataAccess = New TTDataAccess.FRW.TTDataAccess.DataAccess
    Dim objTxn As TTDataAccess.FRW.TTDataAccess.DAComCon = New TTDataAccess.FRW.TTDataAccess.DAComCon
    Dim objbr As BRValidation.ClsBRValidation = New BRValidation.ClsBRValidation

    Public Function FnInitComp()
        Try
            P_CnStr = objBConfg.GetCnStr
            P_strType = objBConfg.GetDBType
            objdb = New TTDataAccess.FRW.TTDataAccess.DataAccess
            objdb.propDBType = CInt(P_strType)

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Unlike DAL_owclearing, "-1" here means rows were found and "0" means none. strRes is local,
    ''' so every call returns a new array.
    ''' </summary>
    Public Function FnGetBranch(ByVal strunqid As String)

        DSObj = New DataSet
        Dim strRes(2) As String
        Try
            colparamName = New Collection
            colParam = New Collection
            ' Only the unique ID and the procedure name are handed to the helper.
            DSObj = objTxn.FuncSPRtnDS(strunqid, "SP_GetBranchDeatils")
            If DSObj.Tables.Count > 0 Then
                If DSObj.Tables(0).Rows.Count > 0 Then
                    strRes(0) = "-1"
                    strRes(1) = objTheDll.FnDSToXML(DSObj)

                Else
                    strRes(0) = "0"
                End If
            Else
                strRes(0) = "0"
            End If
        Catch ex As Exception
            Throw
        End Try
        Return strRes
    End Function
    ''' <summary>
    ''' Assigning to ExecuteDataset sets the return value. If Fill throws, the exception is rethrown
    ''' and nothing is returned.
    ''' </summary>
    Public Function ExecuteDataset() As DataSet
        Try
            Dim adpt As SqlClient.SqlDataAdapter
            Dim cmd As SqlClient.SqlCommand
            Dim Cn As SqlClient.SqlConnection
            ' While P_CnStr is still Nothing, the connection has no connection string and Fill
            ' fails.
            Cn = New SqlClient.SqlConnection(P_CnStr)
            cmd = New SqlClient.SqlCommand()
            cmd.Connection = Cn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SP_GetBranchProductDeatils"
            adpt = New SqlClient.SqlDataAdapter(cmd)
            ExecuteDataset = New DataSet
            ' Fill opens the closed connection, loads each result set as a table named Table,
            ' Table1 and so on, then closes the connection again.
            adpt.Fill(ExecuteDataset)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Property ScrXmlSchema() As String
        Get
            Return _ScrXmlSchema
        End Get
        Set(ByVal Value As String)
            _ScrXmlSchema = Value
        End Set
    End Property
End Class
End Namespace
