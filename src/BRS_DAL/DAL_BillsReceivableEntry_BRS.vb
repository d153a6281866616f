' Keeps an XML schema string and a caption schema string for callers through two plain properties.
' The class inherits MarshalByRefObject, so instances can be reached by reference across
' application domains. The rest of the class is field declarations, including the StrRet and
' StrLclRet arrays and eight helper objects, and it defines no methods.
Namespace BRS_DAL
Public Class DAL_BillsReceivableEntry_BRS
    Inherits MarshalByRefObject

    '***************************************************************************/
    '* NAME           : DAL_BillsReceivableEntry_BRS                                Next/

    '* DESCRIPTION    : Data Access Class
    '* 
    '********************************************************************************/

#Region "Class Level Declarations"

    ''/*************************************************************************************/
    '''Specific Variables Used By Class Module 
    '''/*************************************************************************************/

    Dim DSObj As DataSet
    Dim dsOM As New DataSet

    Dim strLang As String
    Dim p_Result As Integer
    Dim intResult As Integer

    Dim colParam As Collection
    Dim colParamName As Collection
    Dim ColnEntVar() As Collection
    Dim strTName As String

    ''/*************************************************************************************/
    ''' Class Level Variables 
    ''/*************************************************************************************/
    Private StrErrMsg As String
    ''' <summary>
    ''' One As clause types both variables as String; XMLSchema backs ScrXmlSchema and
    ''' ScrCaptnSchema backs ScrXmlCaption.
    ''' </summary>
    Private XMLSchema, ScrCaptnSchema As String

    ''' <summary>
    ''' Declared with upper bound 2, each of these arrays has three slots, indices 0 to 2.
    ''' </summary>
    Private StrRet(2) As String
    Private StrLclRet(2) As String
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
    ''' Initializers build all eight helpers when the class is instantiated, before either property
    ''' is touched.
    ''' </summary>
    Private objBSyGen As New WELNONO.WELNONOGEN.clsWELNONOGEN
    Private objdb As New TTDataAccess.FRW.TTDataAccess.DataAccess
    Private objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Private objTTDepr As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objXMLMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Private objBConfg As New WELNONOFRW.FRW.CBS_Config.CBS_Config
    Private objUnAuth As New WELNONOFRW.FRW.TTUnAuthorized.TTUnAuthorized
    Private objbr As New WELNONO.BRValidation.ClsBRValidation

#Region "Screen Schema"

    ''' <summary>
    ''' Neither property validates its value, and reading one before it is set returns Nothing, the
    ''' default for a String field.
    ''' </summary>
    Public Property ScrXmlSchema() As String

        Get
            Return XMLSchema
        End Get
        Set(ByVal Value As String)
            XMLSchema = Value
        End Set

    End Property
    'Property to store Screen Caption Schema into Class Level Variable
    Public Property ScrXmlCaption() As String
        Get
            Return ScrCaptnSchema
        End Get
        Set(ByVal Value As String)
            ScrCaptnSchema = Value
        End Set

    End Property
#End Region


#End Region



End Class
End Namespace
