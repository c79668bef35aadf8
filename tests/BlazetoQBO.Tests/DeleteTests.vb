Imports Intuit.Ipp.Data

Public Class DeleteTests

    ''' <summary>Opens File > Delete Transactions, picks the entity and hands the dialog to act.</summary>
    Private Shared Function InDeleteDialog(main As Main, act As Action(Of DeleteTransactions)) As String
        ' The Dialogs instance answers message boxes with OK and hands the modal
        ' DeleteTransactions form to OnForm, which fills it in and closes it so that PerformClick
        ' returns.
        Using boxes As New Dialogs
            boxes.OnForm = Sub(f)
                               Dim dialog = DirectCast(f, DeleteTransactions)
                               ' Selecting index 1 picks the entity, and Pick waits for the work
                               ' the selection starts before act runs.
                               Pick(dialog.cmbSelectLocation, 1)
                               act(dialog)
                               dialog.Close()
                           End Sub
            main.DeleteTransactionsToolStripMenuItem.PerformClick()
            Return boxes.All
        End Using
    End Function

    Private Shared Function Dates(Of T As Transaction)() As String
        ' Lists the distinct days of the month on which transactions of type T are dated, sorted,
        ' e.g. "1 2" for FirstDay and SecondDay; the query names the table after the type.
        Return String.Join(" ", Query(Of T)("SELECT * FROM " & GetType(T).Name).Select(Function(x) x.TxnDate.Day).Distinct.OrderBy(Function(d) d))
    End Function

    <Fact>
    Public Sub DeleteRemovesTheDaysPostedTransactions()
        Dim main = OpenMain(NewEntity())
        Run(main, main.btnProcessReceipts, cutoff:=SecondDay)
        ' Receipts for both days are posted first, giving payments on both days and a credit memo
        ' only on the second.
        Assert.Equal("1 2", Dates(Of Payment)())
        Assert.Equal("2", Dates(Of CreditMemo)())
        ' Another location sells to the same customer, on its own class.
        Dim other = Store(New CreditMemo With {.CustomerRef = New ReferenceType With {.Value = "70"}, .ClassRef = New ReferenceType With {.Value = "51"},
                                               .TxnDate = SecondDay, .TxnDateSpecified = True, .Line = {}})

        ' Records whether Process is enabled before any transaction type is ticked.
        Dim enabledWithoutType As Boolean
        Dim shown = InDeleteDialog(main, Sub(dialog)
                                             dialog.dtStartDelete.Value = SecondDay
                                             enabledWithoutType = dialog.btnProcess.Enabled
                                             dialog.cbSales.Checked = True
                                             Click(dialog.btnProcess)
                                         End Sub)
        Assert.False(enabledWithoutType)
        Assert.Contains("Processing is completed.", shown)
        Assert.Equal("1", Dates(Of Invoice)())
        Assert.Equal("1", Dates(Of Payment)())
        ' Deleting the second day's sales leaves only the day-one invoices, payments and journal
        ' entries; the other location's credit memo, on class 51 rather than the entity's 50,
        ' survives.
        Assert.Equal({other.Id}, Query(Of CreditMemo)("SELECT * FROM CreditMemo").Select(Function(c) c.Id))
        Assert.Equal("1", Dates(Of JournalEntry)())
    End Sub

    <Fact>
    Public Sub FailedLookupIsShown()
        Dim main = OpenMain(NewEntity())
        ' The company file lives in the folder that UseSampleCompany put in QBO_COMPANY_FOLDER;
        ' moving it makes every later lookup fail.
        Dim company = IO.Path.Combine(Environment.GetEnvironmentVariable("QBO_COMPANY_FOLDER"), SampleRealm & ".json")
        Dim shown = InDeleteDialog(main, Sub(dialog)
                                             ' QuickBooks Online stops answering for the company once it is connected.
                                             IO.File.Move(company, company & ".away")
                                             dialog.cbSales.Checked = True
                                             Click(dialog.btnProcess)
                                         End Sub)
        ' Each deletion step reports its own exception, so both the invoice message and the COGS
        ' journal message appear.
        Assert.Contains("Exception error deleting Invoices", shown)
        Assert.Contains("Exception error deleting the Sales COGS Journal Entries", shown)
    End Sub

    <Fact>
    Public Sub StartDateInAClosedPeriodMovesPastIt()
        Dim main = OpenMain(NewEntity())
        Dim start As Date
        Dim shown = InDeleteDialog(main, Sub(dialog)
                                             ' Three days before FirstDay is rejected as a closed
                                             ' period, and the picker is moved to FirstDay.
                                             dialog.dtStartDelete.Value = FirstDay.AddDays(-3)
                                             start = dialog.dtStartDelete.Value.Date
                                         End Sub)
        Assert.Contains("Start Date is in a closed period.", shown)
        Assert.Equal(FirstDay, start)
    End Sub
End Class
