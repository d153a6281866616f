' Runs one stored procedure for outward clearing with a single XML string as input, and returns
' the rows as XML in a three-slot string array whose first slot is a status flag. The working
' fields are per instance and each call overwrites them. As a MarshalByRefObject, an instance can
' be reached by reference across application domain boundaries.
Imports WELNONOFRW.FRW
Imports TTDataAccess.FRW

Namespace BRS_DAL
''' <summary>
''' Outward clearing data access. Its namespace is BRS_DAL, like the bills classes, not DAL_BRS as
''' in DAL_OWClrEntry and the other clearing-entry classes, so imports must match.
''' </summary>
Public Class DAL_owclearing : Inherits MarshalByRefObject

    Dim DSObj As DataSet
    Dim dsOM As New DataSet
    Dim strLang As String


    Dim p_Result As Integer
    Dim intResult As Integer
    Dim colParam As Collection
    Dim colParamName As Collection
    Dim ColnEntVar() As Collection
    Dim strTName As String
    Dim StrErrMsg As String
    Dim XMLSchema As String
    ''' <summary>
    ''' Indices 0 to 2: slot 0 carries the status flag and slot 1 the XML.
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


    Dim objBSyGen As WELNONO.WELNONOGEN.clsWELNONOGEN = New WELNONO.WELNONOGEN.clsWELNONOGEN
    Dim objdb As TTDataAccess.FRW.TTDataAccess.DataAccess = New TTDataAccess.FRW.TTDataAccess.DataAccess
    Dim objTxn As TTDataAccess.FRW.TTDataAccess.DAComCon = New TTDataAccess.FRW.TTDataAccess.DAComCon
    Dim objTTDepr As TTDeveloper.StrManip = New TTDeveloper.StrManip
    Dim objXMLMsg As TTXMLMessage.clsXMLMessage = New TTXMLMessage.clsXMLMessage
    Dim objBConfg As CBS_Config.CBS_Config = New CBS_Config.CBS_Config
    Dim objUnAuth As TTUnAuthorized.TTUnAuthorized = New TTUnAuthorized.TTUnAuthorized
    Dim objBr As BRValidation.ClsBRValidation = New BRValidation.ClsBRValidation
    Dim objTheDll As WELNONOFRW.FRW.TTDeveloper.StrManip = New WELNONOFRW.FRW.TTDeveloper.StrManip


    Public Property ScrXmlSchema() As String
        Get
            Return XMLSchema
        End Get
        Set(ByVal Value As String)
            XMLSchema = Value
        End Set
    End Property

    ''' <summary>
    ''' No return type is declared, so the String array comes back as Object. The caller gets "1"
    ''' plus XML when the first table has rows, and otherwise "-1" with slot 1 left as Nothing.
    ''' </summary>
    Public Function FnBRS_sBillsPayAcc_sel(ByVal strunqid As String, ByVal strxml As String)

        Try
            DSObj = New DataSet
            ' Reallocating the array gives each call a fresh one, so an earlier result the caller
            ' still holds is not changed and stale XML cannot leak into a "-1" reply.
            ReDim StrRet(2)
            colParam = New Collection
            colParamName = New Collection
            colParam.Add(strxml)
            colParamName.Add("@p_strxml")
            DSObj = objTxn.FuncSPRtnDS(strunqid, "BRS_sBillsPayAcc_sel", colParam)
            p_Result = 0
          
            ' Only the first table's row count decides the flag, but FnDSToXML is given the whole
            ' DataSet.
            If Not DSObj.Tables.Count = 0 Then
                If Not DSObj.Tables(0).Rows.Count = 0 Then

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
            Throw

        End Try


    End Function

End Class
End Namespace
