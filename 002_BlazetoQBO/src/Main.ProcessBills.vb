Partial Public Class Main
    Inherits System.Windows.Forms.Form

    Private Sub ProcessBills(entity As AppClassHelper.BlazeEntity)
    End Sub
End Class
