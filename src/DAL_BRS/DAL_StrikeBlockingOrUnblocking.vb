' Loads database settings for this class. FnInitComp takes the connection string and database type
' from configuration and recreates objdb with that type, and ScrXmlSchema keeps a schema string
' for the caller. Calling FnInitComp again re-reads configuration and replaces objdb, and until
' the first call P_CnStr and P_strType stay Nothing.
Imports WELNONOFRW.FRW
Imports TTDataAccess.FRW
Imports WELNONO.OperativeActivities

Namespace DAL_BRS
Public Class DAL_StrikeBlockingOrUnblocking : Inherits MarshalByRefObject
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
    Dim Result As Integer

    ''' <summary>
    ''' A non-numeric type setting makes CInt throw, and the exception propagates unchanged. No
    ''' value is assigned, so the function returns Nothing.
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
