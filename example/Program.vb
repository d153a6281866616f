' A caller of the library: the branches, each branch's products, and the bills-payable accounts
' that match the XML filter given on the command line.
Module Program
    Sub Main(ByVal args As String())
        Dim clearing As New WELNONO.DAL_BRS.DAL_InwardClearingEntry
        clearing.FnInitComp()
        Dim branches As String() = clearing.FnGetBranch("example")
        Console.WriteLine("FnGetBranch: " & branches(0) & " " & branches(1))
        Console.WriteLine("ExecuteDataset: " & clearing.ExecuteDataset().GetXml())
        Dim accounts As String() = New WELNONO.BRS_DAL.DAL_BillsEnty().FnBRS_sBillsPayAcc_sel("example", args(0))
        Console.WriteLine("FnBRS_sBillsPayAcc_sel: " & accounts(0) & " " & accounts(1))
    End Sub
End Module
