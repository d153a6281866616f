Imports WELNONOFRW.FRW
Imports TTDataAccess.FRW


Namespace BRS_DAL
''' <summary>
''' Data access for stop-payment of cheques. Like the other BRS_DAL classes it has no FnInitComp,
''' and it only exposes the two schema properties.
''' </summary>
Public Class DAL_StopPaymentCheque : Inherits MarshalByRefObject
    ''' <summary>
    ''' DSObj starts as Nothing, while dsOM below is created empty with each instance, so code
    ''' reading DSObj must assign it first.
    ''' </summary>
    Dim DSObj As DataSet
    Dim dsOM As New DataSet
    Dim strLang As String

    Dim p_Result As Integer
    Dim intResult As Integer
    Dim colParam As Collection
    Dim colParamName As Collection
    ''' <summary>
    ''' Declared as an array of Collection with no bounds, so it stays Nothing until it is
    ''' dimensioned.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim strTName As String
    Dim StrErrMsg As String
    Dim XMLSchema As String
    Dim ScrCaptnSchema As String
    ''' <summary>
    ''' VB array bounds give the upper index, so StrRet and StrLclRet each hold three strings, at
    ''' indices 0 to 2.
    ''' </summary>
    Dim StrRet(2) As String
    Dim StrLclRet(2) As String

    Dim strUnqID As String
    Dim strUsrID As String
    Dim strMnuID As String
    Dim strScrID As String
    Dim strLogDt As String
    Dim strOPRTN As String
    Dim P_CnStr As String
    Dim P_strType As String
    Dim strLogDtTime As String

    ''' <summary>
    ''' Each helper below is constructed once per instance of this class, when the instance is
    ''' created.
    ''' </summary>
    Dim objBSyGen As WELNONO.WELNONOGEN.clsWELNONOGEN = New WELNONO.WELNONOGEN.clsWELNONOGEN
    Dim objdb As TTDataAccess.FRW.TTDataAccess.DataAccess = New TTDataAccess.FRW.TTDataAccess.DataAccess
    Dim objTxn As TTDataAccess.FRW.TTDataAccess.DAComCon = New TTDataAccess.FRW.TTDataAccess.DAComCon
    Dim objTTDepr As TTDeveloper.StrManip = New TTDeveloper.StrManip
    Dim objXMLMsg As TTXMLMessage.clsXMLMessage = New TTXMLMessage.clsXMLMessage
    Dim objBConfg As CBS_Config.CBS_Config = New CBS_Config.CBS_Config
    Dim objUnAuth As TTUnAuthorized.TTUnAuthorized = New TTUnAuthorized.TTUnAuthorized

    Dim objbr As BRValidation.ClsBRValidation = New BRValidation.ClsBRValidation

    ''' <summary>
    ''' Backed by the XMLSchema field.
    ''' </summary>
    Public Property ScrXmlSchema() As String
        Get
            ' Returns Nothing until the setter has run, since a String field starts as Nothing.
            Return XMLSchema
        End Get
        Set(ByVal Value As String)
            ' The value is stored as given with no checks, so Nothing or an empty string passes
            ' through.
            XMLSchema = Value
        End Set
    End Property

    ''' <summary>
    ''' Caption schema, backed by ScrCaptnSchema.
    ''' </summary>
    Public Property ScrXmlCaption() As String
        Get
            Return ScrCaptnSchema
        End Get
        Set(ByVal Value As String)
            ' As with ScrXmlSchema, the value is kept unchanged and the getter reads it back.
            ScrCaptnSchema = Value
        End Set
    End Property

   

End Class
End Namespace
