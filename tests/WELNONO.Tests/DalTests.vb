Imports System.Configuration
Imports System.Data
Imports System.IO
Imports System.Linq
Imports System.Runtime.Remoting
Imports Npgsql
Imports WELNONO.BRS_DAL
Imports WELNONO.DAL_BRS

' The tests share one database, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test makes its own rows in PostgreSQL and calls the library as a screen does, through the
''' SQL Server stand-in that run.sh starts.
''' </summary>
Public Class DalTests
    Const Branch001 As String = "<BillsPay><BranchCode>001</BranchCode></BillsPay>"

    Public Sub New()
        Exec("TRUNCATE branch_products, branches, bills_pay_accounts")
    End Sub

    <Theory>
    <InlineData(GetType(DAL_BillsDepDetls_BRS))>
    <InlineData(GetType(DAL_BillsEnty))>
    <InlineData(GetType(DAL_BillsEnty_BRS))>
    <InlineData(GetType(DAL_BillsEnty_CCC))>
    <InlineData(GetType(DAL_BillsEnty_EMP))>
    <InlineData(GetType(DAL_owclearing))>
    Public Sub BillsPayLookupReturnsTheAccountsOfTheBranchInTheXml(ByVal dalType As Type)
        Exec("INSERT INTO bills_pay_accounts VALUES ($1, $2, $3), ($4, $5, $6), ($7, $8, $9)",
             "BP-1", "001", "Drafts payable", "BP-2", "001", "Pay orders", "BP-3", "002", "Drafts payable")
        Dim dal As Object = Activator.CreateInstance(dalType)

        Dim found As String() = dal.FnBRS_sBillsPayAcc_sel("test", Branch001)
        Assert.Equal("1", found(0))
        Assert.Equal({"BP-1", "BP-2"}, Column(found(1), "account_no"))

        found = dal.FnBRS_sBillsPayAcc_sel("test", "<BillsPay><BranchCode>009</BranchCode></BillsPay>")
        Assert.Equal("-1", found(0))
    End Sub

    <Fact>
    Public Sub FnGetBranchListsTheBranchesOrZeroWhenThereAreNone()
        Dim dal As New DAL_InwardClearingEntry
        Assert.Equal("0", dal.FnGetBranch("test")(0))

        Exec("INSERT INTO branches VALUES ($1, $2), ($3, $4)", "001", "Main Street", "002", "Harbour Road")
        Dim found As String() = dal.FnGetBranch("test")
        Assert.Equal("-1", found(0))
        Assert.Equal({"Main Street", "Harbour Road"}, Column(found(1), "branch_name"))
    End Sub

    <Fact>
    Public Sub ExecuteDatasetReturnsTheBranchProductsOnTheConfiguredConnection()
        Exec("INSERT INTO branches VALUES ($1, $2)", "001", "Main Street")
        Exec("INSERT INTO branch_products VALUES ($1, $2, $3), ($4, $5, $6)", "001", "SB", "Savings", "001", "BP", "Bills payable")
        Dim dal As New DAL_InwardClearingEntry
        dal.FnInitComp()

        Dim products = dal.ExecuteDataset().Tables(0).Rows.Cast(Of DataRow)()
        Assert.Equal({"BP", "SB"}, products.Select(Function(r) CStr(r("product_code"))))

        Dim domain = NewDomain(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Unreachable.config"))
        Try
            Dim remote As Object = domain.CreateInstanceAndUnwrap(dal.GetType().Assembly.FullName, dal.GetType().FullName)
            remote.FnInitComp()
            Assert.Throws(Of SqlClient.SqlException)(Sub() remote.ExecuteDataset())
        Finally
            AppDomain.Unload(domain)
        End Try
    End Sub

    <Theory>
    <InlineData(GetType(DAL_IW_EntryScreen))>
    <InlineData(GetType(DAL_InwClrEntryRejection))>
    <InlineData(GetType(DAL_InwardClearingEntry))>
    <InlineData(GetType(DAL_InwardEntryEnquiry))>
    <InlineData(GetType(DAL_OWClrEntry))>
    <InlineData(GetType(DAL_StrikeBlockingOrUnblocking))>
    Public Sub FnInitCompTakesANumericDBTypeAndThrowsOnAnyOther(ByVal dalType As Type)
        Dim dal As Object = Activator.CreateInstance(dalType)
        dal.FnInitComp()

        Dim domain = NewDomain(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BadDBType.config"))
        Try
            Dim remote As Object = domain.CreateInstanceAndUnwrap(dalType.Assembly.FullName, dalType.FullName)
            Assert.Throws(Of InvalidCastException)(Sub() remote.FnInitComp())
        Finally
            AppDomain.Unload(domain)
        End Try
    End Sub

    <Fact>
    Public Sub EveryClassCanBeCreatedAndKeepsSchemaAndCaptionApart()
        Dim dalTypes = GetType(DAL_BillsEnty).Assembly.GetTypes().Where(Function(t) t.Name.StartsWith("DAL_")).ToList()
        Assert.Equal(16, dalTypes.Count)
        For Each dalType In dalTypes
            Dim dal As Object = Activator.CreateInstance(dalType)
            If dalType.GetProperty("ScrXmlSchema") IsNot Nothing Then dal.ScrXmlSchema = "<SCHEMA/>"
            If dalType.GetProperty("ScrXmlCaption") IsNot Nothing Then
                dal.ScrXmlCaption = "<CAPTION/>"
                Assert.Equal("<CAPTION/>", dal.ScrXmlCaption)
            End If
            If dalType.GetProperty("ScrXmlSchema") IsNot Nothing Then Assert.Equal("<SCHEMA/>", dal.ScrXmlSchema)
        Next
    End Sub

    <Fact>
    Public Sub AClassInAnotherDomainIsCalledThroughAProxy()
        Exec("INSERT INTO branches VALUES ($1, $2)", "001", "Main Street")
        Dim domain = NewDomain(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile)
        Try
            Dim dalType = GetType(DAL_InwardClearingEntry)
            Dim dal As Object = domain.CreateInstanceAndUnwrap(dalType.Assembly.FullName, dalType.FullName)
            Assert.True(RemotingServices.IsTransparentProxy(dal))

            dal.FnInitComp()
            Dim found As String() = dal.FnGetBranch("test")
            Assert.Equal({"Main Street"}, Column(found(1), "branch_name"))
        Finally
            AppDomain.Unload(domain)
        End Try
    End Sub

    Private Shared Function NewDomain(ByVal configFile As String) As AppDomain
        Dim setup As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = configFile}
        Return AppDomain.CreateDomain("caller", Nothing, setup)
    End Function

    ''' <summary>
    ''' The values of one column of the rows in the XML that the library returned.
    ''' </summary>
    Private Shared Function Column(ByVal xml As String, ByVal name As String) As String()
        Dim ds As New DataSet
        ds.ReadXml(New StringReader(xml))
        Return ds.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(name))).ToArray()
    End Function

    Private Shared Sub Exec(ByVal sql As String, ByVal ParamArray values As Object())
        Using cn As New NpgsqlConnection(ConfigurationManager.AppSettings("PgCnStr"))
            cn.Open()
            Using cmd As New NpgsqlCommand(sql, cn)
                For Each v In values
                    cmd.Parameters.Add(New NpgsqlParameter With {.Value = v})
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Class
