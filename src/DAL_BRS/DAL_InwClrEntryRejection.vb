' Prepares data access for this rejection screen. FnInitComp loads the connection string and
' database type from configuration and recreates the data-access object with that type. Two
' properties hold a screen schema string and a caption string for the caller, and neither checks
' what it stores.
Imports WELNONOFRW.FRW
Imports TTDataAccess.FRW

Namespace DAL_BRS
Public Class DAL_InwClrEntryRejection : Inherits MarshalByRefObject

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
    Private _ScrXmlCaption As String
    ''' <summary>
    ''' Starts as an empty ERRMSG element instead of Nothing.
    ''' </summary>
    Dim strerrmsg As String = "<ERRMSG></ERRMSG>"
    Dim objBConfg As CBS_Config.CBS_Config = New CBS_Config.CBS_Config
    Dim objXMLMsg As TTXMLMessage.clsXMLMessage = New TTXMLMessage.clsXMLMessage
    Dim objTheDll As TTDeveloper.StrManip = New TTDeveloper.StrManip
    Dim objdb As TTDataAccess.FRW.TTDataAccess.DataAccess = New TTDataAccess.FRW.TTDataAccess.DataAccess
    Dim objDATxn As TTDataAccess.FRW.TTDataAccess.DAComCon = New TTDataAccess.FRW.TTDataAccess.DAComCon
    Dim objbr As BRValidation.ClsBRValidation = New BRValidation.ClsBRValidation


    ''' <summary>
    ''' The database type string goes through CInt, so a non-numeric setting raises an exception
    ''' that is rethrown as is. The new DataAccess discards the instance built at field
    ''' initialisation.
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
    Public Property ScrXmlCaption() As String
        Get
            Return _ScrXmlCaption
        End Get
        Set(ByVal Value As String)
            _ScrXmlCaption = Value
        End Set
    End Property
End Class
End Namespace
