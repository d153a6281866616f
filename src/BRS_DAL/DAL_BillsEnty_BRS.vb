' Exposes the BRS_sBillsPayAcc_sel read to remote callers: the class inherits MarshalByRefObject,
' so it can be used by reference across application domains. A call resets the DataSet, result
' array and parameter collections held in fields. It then sends the caller's XML through objTxn
' and turns the returned DataSet into a "1" or "-1" flag with XML. ScrXmlSchema stores a string
' that the select method leaves untouched.
Namespace BRS_DAL
Public Class DAL_BillsEnty_BRS
    Inherits MarshalByRefObject

    '***************************************************************************/
    '* NAME           : DAL_BillsEntry_BRS                                Next/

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
    Private XMLSchema As String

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

    Private objBSyGen As New WELNONO.WELNONOGEN.clsWELNONOGEN
    Private objdb As New TTDataAccess.FRW.TTDataAccess.DataAccess
    Private objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Private objTTDepr As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objXMLMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Private objBConfg As New WELNONOFRW.FRW.CBS_Config.CBS_Config
    Private objUnAuth As New WELNONOFRW.FRW.TTUnAuthorized.TTUnAuthorized
    Private objBr As New WELNONO.BRValidation.ClsBRValidation

#Region "Screen Schema"

    Public Property ScrXmlSchema() As String

        Get
            Return XMLSchema
        End Get
        Set(ByVal Value As String)
            XMLSchema = Value
        End Set

    End Property

#End Region

#End Region

#Region "FnBRS_sBillsPayAcc_sel"
    ''' <summary>
    ''' Without an As clause the return type is Object, and callers get back the StrRet array. An
    ''' empty or missing first table gives {"-1", Nothing, Nothing}.
    ''' </summary>
    Public Function FnBRS_sBillsPayAcc_sel(ByVal strunqid As String, ByVal strxml As String)
        Try
            DSObj = New DataSet
            ReDim StrRet(2)
            colParam = New Collection
            colParamName = New Collection

            ' The caller's XML is passed unchanged as the single parameter value.
            colParam.Add(strxml)
            colParamName.Add("@p_strxml")


            With objTxn
                ' FuncSPRtnDS takes the id, the procedure name and the parameter collection. It
                ' hands back a DataSet that replaces the empty one made above.
                DSObj = .FuncSPRtnDS(strunqid, "BRS_sBillsPayAcc_sel", colParam)
                p_Result = 0
            End With
            ' Two checks are needed: first for no tables at all, then for a first table with no
            ' rows. Both cases give "-1".
            If DSObj.Tables.Count <> 0 Then
                If DSObj.Tables(0).Rows.Count <> 0 Then
                    StrRet(0) = "1"
                    StrRet(1) = objTTDepr.FnDSToXML(DSObj)
                    Return StrRet
                Else
                    StrRet(0) = "-1"
                    Return StrRet
                End If
            Else
                StrRet(0) = "-1"
                Return StrRet
            End If

        Catch ex As Exception
            ' Throw with no argument keeps the original stack trace for the caller.
            Throw
        Finally

        End Try

    End Function
#End Region


End Class

End Namespace
