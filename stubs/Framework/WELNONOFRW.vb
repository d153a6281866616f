' Stand-in for the framework's configuration, string and message helpers, which no registry serves.
' Only the members that the library calls are here; the classes it only creates are empty.
Imports System.Configuration

Namespace WELNONOFRW.FRW.CBS_Config
''' <summary>
''' Reads the settings CnStr and DBType from the appSettings of the calling application's .config.
''' </summary>
Public Class CBS_Config
    Public Function GetCnStr() As String
        Return ConfigurationManager.AppSettings("CnStr")
    End Function

    Public Function GetDBType() As String
        Return ConfigurationManager.AppSettings("DBType")
    End Function
End Class
End Namespace

Namespace WELNONOFRW.FRW.TTDeveloper
Public Class StrManip
    ''' <summary>
    ''' The DataSet's rows as XML.
    ''' </summary>
    Public Function FnDSToXML(ByVal ds As DataSet) As String
        Return ds.GetXml()
    End Function
End Class
End Namespace

Namespace WELNONOFRW.FRW.TTXMLMessage
Public Class clsXMLMessage
End Class
End Namespace

Namespace WELNONOFRW.FRW.TTUnAuthorized
Public Class TTUnAuthorized
End Class
End Namespace
