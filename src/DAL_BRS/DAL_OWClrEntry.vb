' Configures data access for this entry screen. FnInitComp reads the connection string and
' database type from configuration and swaps in a fresh data-access object set to that type, and
' ScrXmlSchema stores a schema string for the caller. P_CnStr and P_strType hold Nothing until
' FnInitComp has run.
Imports WELNONOFRW.FRW
Imports TTDataAccess.FRW

Namespace DAL_BRS
Public Class DAL_OWClrEntry : Inherits MarshalByRefObject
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
    Private colnEntVar() As Collection
    Dim objWELNONOGEN As WELNONOGEN.clsWELNONOGEN = New WELNONOGEN.clsWELNONOGEN


    ''' <summary>
    ''' CInt rejects a non-numeric type setting by throwing, and the catch rethrows it without
    ''' change. Afterwards objdb refers to the new instance, not the one created with the field. The
    ''' function returns Nothing, since no value is assigned.
    ''' </summary>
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
