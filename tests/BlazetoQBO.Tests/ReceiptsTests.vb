Imports Intuit.Ipp.Data

Public Class ReceiptsTests

    <Fact>
    Public Sub ReceiptsPostsEachDay()
        Dim main = OpenMain(NewEntity())
        Using boxes As New Dialogs
            main.cbCutoffDate.Checked = True
            main.dtpCutoffDate.Value = SecondDay
            Click(main.btnProcessReceipts)
            Console.WriteLine(boxes.All)
        End Using
        Console.WriteLine(ReadLog)
        For Each inv In Query(Of Invoice)("SELECT * FROM Invoice")
            Console.WriteLine(inv.TxnDate & " " & inv.TotalAmt & " " & inv.DocNumber)
            For Each l In inv.Line
                Console.WriteLine("   " & l.Amount & " " & l.DetailType.ToString & " " & If(TypeOf l.AnyIntuitObject Is SalesItemLineDetail, CType(l.AnyIntuitObject, SalesItemLineDetail).ItemRef.Value, "") & " " & l.Description)
            Next
        Next
        For Each p In Query(Of Payment)("SELECT * FROM Payment")
            Console.WriteLine("pay " & p.TxnDate & " " & p.TotalAmt & " " & p.PaymentMethodRef.Value)
        Next
        For Each p In Query(Of CreditMemo)("SELECT * FROM CreditMemo")
            Console.WriteLine("cm " & p.TxnDate & " " & p.TotalAmt)
        Next
        For Each j In Query(Of JournalEntry)("SELECT * FROM JournalEntry")
            Console.WriteLine("je " & j.TxnDate & " " & j.PrivateNote)
            For Each l In j.Line
                Dim d = CType(l.AnyIntuitObject, JournalEntryLineDetail)
                Console.WriteLine("   " & l.Amount & " " & d.PostingType.ToString & " " & d.AccountRef.Value)
            Next
        Next
    End Sub
End Class
