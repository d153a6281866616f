' Declares the same state fields and helper objects as the other BRS_DAL data classes but has no
' methods or properties of its own. Unlike those classes, it does not inherit MarshalByRefObject.
Namespace BRS_DAL
Public Class DAL_BillsPayEntry


#Region "Class Level Declarations"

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
    Private XMLSchema As String

    ''' <summary>
    ''' Upper bound 2 gives each of these arrays three slots, indices 0 to 2.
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
    ''' Field initializers create all eight helpers whenever the class is instantiated, so
    ''' construction needs each of these types to be loadable.
    ''' </summary>
    Private objBSyGen As New WELNONO.WELNONOGEN.clsWELNONOGEN
    Private objdb As New TTDataAccess.FRW.TTDataAccess.DataAccess
    Private objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Private objTTDepr As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objXMLMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Private objBConfg As New WELNONOFRW.FRW.CBS_Config.CBS_Config
    Private objUnAuth As New WELNONOFRW.FRW.TTUnAuthorized.TTUnAuthorized
    Private objbr As New WELNONO.BRValidation.ClsBRValidation

    

#End Region

End Class
End Namespace
