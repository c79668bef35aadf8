' Runs the main window of the connector. On load it reads the command-line switches, prepares
' folders and settings, and repeats the product login until it succeeds or the user quits. It then
' resets the form, runs the updater, trims old logs and gets the QBO connection. In hidden mode it
' awaits AutoProcess and closes; otherwise the form stays open for manual use. ResetForm,
' SetupLocationSelection and the entity combo handler share appSettings, entityList,
' SelectedLocation and demoText, so demoText must be final before ResetForm runs. The settings and
' delete dialogs both lead back to a rebuild of the entity combo.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports CommonClass
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports APIHelper.CheckinModule
Imports System.Math
Imports ACSIEncryption
Imports QBOnlineHelper
Imports System.Data.SqlClient
Imports Intuit.Ipp.Data
Imports System.Threading.ThreadState
Imports Blaze_to_QBO.CommonMethod
Imports AppClassHelper.AppSettings
Imports AppMethodHelper
Imports ApplicationUpdater
Imports BlazeAPIHelper.BlazeLogin
Imports BlazeAPIHelper.BlazeModule
Imports BlazeAPIHelper.BlazeLocationClass
Imports BlazeAPIHelper.BlazeProductClass
Imports BlazeAPIHelper.BlazeSalesClass
Imports BlazeAPIHelper.BlazeReturnClass
Imports BlazeAPIHelper.BlazeCategoryClass
Imports BlazeAPIHelper.BlazeDeductionClass
Imports BlazeAPIHelper.BlazeCheckinClass
Imports QBOnlineHelper.QBOnlineHelper
Imports QBOnlineHelper.QBOEntities
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recreated as an empty list on every load, before any processing can add to it.
    ''' </summary>
    Private errorList As List(Of ErrorItem)
    Private errorSpreadsheet As String
    Private manualCreditsProcessed As Boolean
    Private summaryList As SummaryList
    Private summaryErrorList As New SummaryList
    Private dbErrMessage As String
    ''' <summary>
    ''' Name of the entity picked in the combo, or empty when the placeholder or nothing is
    ''' selected; appended to the title by ResetForm and passed to the settings and delete dialogs.
    ''' </summary>
    Private SelectedLocation As String
    ''' <summary>
    ''' Data source of the entity combo, rebuilt by SetupLocationSelection; it holds a placeholder
    ''' at index 0 unless there is exactly one entity.
    ''' </summary>
    Private entityList As List(Of AppClassHelper.BlazeEntity)
    Private SettingsList As List(Of ConfigItem)

    'Since Integrated Application, add the parameters for User Name, Qualifier, Version Number, ApplicationID, Acsi Referral Code
    Private hideGUI As Boolean
    ''' <summary>
    ''' Set only by the INSTALLING switch and passed straight to the updater.
    ''' </summary>
    Private installing As Boolean
    Private isTestMode As Boolean
    ''' <summary>
    ''' Result of the product login; a Code of 0 ends the login loop, and IsDemo, KillDate and
    ''' CountRemaining decide demoText.
    ''' </summary>
    Private acsiLogin As APIHelper.CheckinClass.ACSILoginResponse
    ''' <summary>
    ''' Trial suffix for the window title; it is left empty for a non-demo login, so the title then
    ''' gets nothing extra.
    ''' </summary>
    Private demoText As String
    ''' <summary>
    ''' Reset to False at the end of a successful load.
    ''' </summary>
    Private checkedIn As Boolean
    Private salesSummaryList As List(Of AppClassHelper.SalesDetail)
    Private returnsSummaryList As List(Of AppClassHelper.SalesDetail)
    'Payment Variables
    Private paymentSummaryList As List(Of AppClassHelper.PaymentSummary)
    Private returnsPaymentSummaryList As List(Of AppClassHelper.PaymentSummary)

    'File output variables
    Private TargetFile As StreamWriter
    Private targetfilename As String
    Private targetfilepath As String
    Friend _authTicketInfo As AuthTicketInfo

    Friend _qBOnlineHelper As QBOnlineHelper.QBOnlineHelper

    Private msg As String
    Private companyPreferences As Preferences
    Private classTrackingEnabled As Boolean
    Private classTrackingPerTxn As Boolean
    Private classTrackingPerLine As Boolean
    Private classID As String
    Private departmentTrackingEnabled As Boolean
    Private departmentLabel As String
    Private departmentID As String
    Private companyInfo As CompanyInfo

    Private components As System.ComponentModel.IContainer

    Friend WithEvents cbSingleDate As System.Windows.Forms.CheckBox
    Friend WithEvents lblCutoffDate As System.Windows.Forms.Label
    Friend WithEvents dtpCutoffDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents cbCutoffDate As System.Windows.Forms.CheckBox
    Friend WithEvents ViewLogFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteTransactionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pbTrxID As System.Windows.Forms.ProgressBar
    Friend WithEvents pbTrxBatch As System.Windows.Forms.ProgressBar

    ''' <summary>
    ''' Builds only the designer controls; all runtime setup waits for the Load event.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Order matters: TLS and settings upgrade first, then switches that set flags read later, then
    ''' folders, login, ResetForm (needs demoText), updater, log cleanup and connection. As an Async
    ''' Sub, the handler returns control to the message loop while AutoProcess is awaited. Any
    ''' exception shows a message box and closes the form.
    ''' </summary>
    Private Async Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'Because TLS was tightened in 2018.  As of 6/27/2023, only TLS 1.2 is accepted for API calls
            CCRErrorMode.SetError()
            ' Set process-wide before the first web call, so the login, updater and QBO calls
            ' below all use it.
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

            'Use for upgrading application to current version
            If New Version(My.Settings.SettingsVersion) < My.Application.Info.Version Then
                My.Settings.Upgrade()
                My.Settings.SettingsVersion = My.Application.Info.Version.ToString()
                My.Settings.Save()
            End If

            For Each Str As String In My.Application.CommandLineArgs
                ' Switches are matched case-insensitively and unknown arguments are ignored;
                ' repeating a switch just sets the same flag again.
                Select Case Str.ToUpper
                    Case "XYZZY"
                    Case "HIDE"
                        hideGUI = True
                    Case "TESTAPI"
                        isTestWebAPI = True
                    Case "SANDBOX"
                        isQBOSandbox = True
                    Case "DEMO"
                        demoLocation = "quaridex-santarosa"
                    Case "TESTMODE"
                        isTestMode = True
                    Case "INSTALLING"
                        installing = True
                End Select
            Next

            'Establish the folders and files for this and other applications
            EstablishFoldersAndFiles()

            errorList = New List(Of ErrorItem)

            ActiveQBFileAndPath = "" 'do not save QB file name and Path settings

            SelectedLocation = ""

            ' First load reads from CommonDataFolder; ResetForm reloads from appFolder once setup
            ' is confirmed.
            appSettings = New AppClassHelper.AppSettings(My.Settings.CommonDataFolder)

            Dim retry As Boolean = False
            ' Each pass tries the stored credentials; only a Code of 0 sets retry and leaves the
            ' loop, and in GUI mode choosing to re-enter clears the credentials so the next pass
            ' reopens the login dialog.
            Do Until retry = True
                If String.IsNullOrEmpty(My.Settings.ACSIUserName) Or String.IsNullOrEmpty(My.Settings.ACSIEncryptedPassword) Then
                    Dim pl As New ProductLogin
                    pl.LoadProductLogin()
                    Dim result As DialogResult = DialogResult.Retry
                    ' The login dialog is shown again for as long as it returns Retry; Cancel
                    ' closes the form, and any other result goes on to the login with whatever
                    ' credentials are now saved.
                    Do While result = DialogResult.Retry
                        result = pl.ShowDialog()
                    Loop
                    If result = DialogResult.Cancel Then
                        Me.Close()
                        Return
                    End If
                End If


                acsiLogin = APIHelper.CheckinModule.ACSIProductLogin(My.Settings.ACSIUserName, My.Settings.ACSIEncryptedPassword, "76", False, isTestWebAPI, "https://licensing.example")

                demoText = ""
                ' KillDate wins over CountRemaining. For example, a demo with no kill date and 5
                ' uses left gives " (Trial Count Remaining: 5)", and a demo with neither gives "
                ' (Trial)".
                If acsiLogin.IsDemo Then
                    If acsiLogin.KillDate IsNot Nothing Then
                        demoText = " (Trial Expires " & acsiLogin.KillDate.Value.ToShortDateString & ")"
                    ElseIf acsiLogin.CountRemaining IsNot Nothing Then
                        demoText = " (Trial Count Remaining: " & acsiLogin.CountRemaining.Value.ToString & ")"
                    Else
                        demoText = " (Trial)"
                    End If
                End If

                ' Hidden mode cannot ask, so it logs and closes. In GUI mode, Yes wipes and saves
                ' empty credentials and loops again; No logs and closes.
                If acsiLogin.Code <> 0 Then 'something went wrong, should be checking for demo code first, then other errors
                    LogEntry(logFile, "Product Verification Login failed.", False)
                    LogEntry(logFile, "Error Code: " & acsiLogin.Code.ToString & "  Error Message: " & acsiLogin.Message, False)
                    Dim errmsg2 As String = "Product Verification failed." & vbLf & vbLf &
                            "Error Code: " & acsiLogin.Code.ToString & vbLf & vbLf &
                            "Error Message: " & acsiLogin.Message
                    If hideGUI = False Then
                        errmsg2 &= vbLf & vbLf & "Re-enter login credentials?"
                        Dim result As DialogResult = MessageBox.Show(errmsg2, "Product Verification", MessageBoxButtons.YesNo)
                        If result = DialogResult.Yes Then
                            My.Settings.ACSIUserName = ""
                            My.Settings.ACSIEncryptedPassword = ""
                            My.Settings.Save()
                        Else
                            LogEntry(logFile, errmsg2, False)
                            Me.Close()
                            Return
                        End If
                    Else
                        LogEntry(logFile, errmsg2, False)
                        Me.Close()
                        Return
                    End If
                Else
                    retry = True
                End If
            Loop


            ' Called only after the login loop, because the title it builds includes demoText.
            ResetForm()

            Dim au As New ApplicationUpdater.ApplicationUpdater(PRODID, isTestWebAPI, "https://licensing.example")
            au.InstallUpdate(installing, appFolder, My.Settings.CommonDataFolder, logFile, isTestMode, isTestWebAPI)
            'Delete old log files, keeping the configured retention
            If Not String.IsNullOrEmpty(My.Settings.CommonDataFolder) Then
                ' Cleanup runs only when a data folder exists, and both patterns use the same
                ' retention taken from appSettings.
                DeleteOldLogs(logFile, "Processing_Error_*.log", appSettings.LogFileRetention)
                DeleteOldLogs(logFile, "Processing_*.log", appSettings.LogFileRetention)
            End If

            'Since Integrated Application, load the qualifier and Security Token into memory
            qboEnvironment = "Production"

            ' Only the SANDBOX switch selects "Sandbox"; without it the environment stays
            ' "Production".
            If isQBOSandbox Then
                qboEnvironment = "Sandbox"
            End If

            'returns  a webapplication model (.Security Token) for QBO API Calls
            'qboEnvironment can be SANDBOX or PRODUCTION
            If qboConnection Is Nothing Then
                ' Fetched only when no connection exists yet; an existing connection is reused.
                qboConnection = APIHelper.CheckinModule.QBOApplicationConnection(PRODID, isTestWebAPI, isQBOSandbox, "https://licensing.example")
            End If

            checkedIn = False

            If hideGUI Then
                ' Hidden runs process without user input and then close; in GUI mode the form
                ' simply stays open.
                Await AutoProcess()
                Me.Close()
            End If

        Catch ex As Exception
            MessageBox.Show("Error in ResetForm:" & vbLf & vbLf & ex.Message, "ResetForm Error", MessageBoxButtons.OK)
            Me.Close()
        End Try


    End Sub

    ''' <summary>
    ''' Restores the idle state: it rebuilds the title, clears the labels, makes sure setup is
    ''' complete, moves inventory asset mappings where needed, saves the settings and rebuilds the
    ''' entity combo. For example, demoText " (Trial)" with location "North" adds " (Trial) (North)"
    ''' to the base title.
    ''' </summary>
    Private Sub ResetForm()
        'Reconnect to database, reload settings, reset the form
        Me.Text = "Blaze to QuickBooks On-Line Connector"
        Me.Text &= demoText
        If Not String.IsNullOrEmpty(SelectedLocation) Then
            Me.Text &= " (" & SelectedLocation & ")"
        End If
        lblStatus.Text = ""
        lblReceiptsProcessed.Text = ""
        lblBillsProcessed.Text = ""
        lblTransBatch.Visible = False
        lblTransID.Visible = False
        lbltrxBatch.Visible = False
        lbltrxID.Visible = False
        ' Unchecking the date pickers matters because SetButtonAndDate enables a process button
        ' for a recent date only while its picker is checked.
        dtReceipts.Checked = False
        dtBills.Checked = False
        lblExcelStatus.ForeColor = Color.Black
        lblExcelStatus.Text = ""
        lblExcelStatus.Refresh()

        manualCreditsProcessed = False

        Dim localEnforceUnsignedValues As Boolean = True
        Try

            ' While CommonDataFolder is empty the user is asked again after each settings dialog.
            ' No closes the form and leaves the loop. Once the folder is set, settings are
            ' reloaded from appFolder and the loop exits.
            Do
                If String.IsNullOrEmpty(My.Settings.CommonDataFolder) Then
                    Dim response1 As DialogResult = MessageBox.Show("The setup process is incomplete. Do you want to complete the setup?",
                                                                    "Incomplete Setup",
                                                                    MessageBoxButtons.YesNo)
                    If response1 = Windows.Forms.DialogResult.No Then
                        'User chose No.
                        Me.Close()
                        Exit Do
                    End If
                    'Else assume they choose Yes

                    Dim settingsForm As New AppSettingsTree
                    ' Left False whenever this setup branch ran, which triggers the second
                    ' settings pass further down.
                    localEnforceUnsignedValues = False
                    If Not String.IsNullOrEmpty(My.Settings.CommonDataFolder) Then localEnforceUnsignedValues = True
                    settingsForm.LoadSettings(SelectedLocation, localEnforceUnsignedValues)
                    settingsForm.ShowDialog()
                    'get the appsettings from the application folder

                    If Not String.IsNullOrEmpty(My.Settings.CommonDataFolder) Then
                        EstablishFoldersAndFiles()
                        appSettings = New AppClassHelper.AppSettings(appFolder)
                    End If
                Else

                    'Get any settings added in later versions that may not exist in their config file
                    appSettings = New AppClassHelper.AppSettings(appFolder)


                    Exit Do
                End If
            Loop

            ' After a first-time setup, the settings tree is shown once more with enforcement on
            ' and no entity preselected.
            If Not String.IsNullOrEmpty(My.Settings.CommonDataFolder) And localEnforceUnsignedValues = False Then
                AppSettingsTree.LoadSettings("", True)
                AppSettingsTree.ShowDialog()
            End If

            ' For entities that do not break out medical and have no InvAssetProductXref, each
            ' ProductXref's asset ID moves into a new InvAssetProductXref list. For example, rows
            ' (A,10) and (B,20) become an asset list [(A,10),(B,20)], and both ProductXref IDs
            ' become "". Later runs skip entities whose list is already filled.
            If appSettings.BlazeEntitySettings.Count > 0 Then
                Dim blazeEntities As New List(Of AppClassHelper.BlazeEntity)
                For Each BE As AppClassHelper.BlazeEntity In appSettings.BlazeEntitySettings
                    Dim blrec As AppClassHelper.BlazeEntity = BE
                    If Not BE.BreakoutAdultMedical Then
                        'If Breakout is false, then need to assign the Medical Invasset account to AppSettings.ProductXref.qbinventoryassetlistid
                        If BE.InvAssetProductXref Is Nothing OrElse BE.InvAssetProductXref.Count = 0 Then
                            If BE.ProductXref IsNot Nothing AndAlso BE.ProductXref.Count > 0 Then
                                'set entity productxref asset list ID to product xref asset list ID
                                Dim productInvAsset As New List(Of AppClassHelper.InvAssetProductXref)
                                For Each prodX As AppClassHelper.ProductXref In BE.ProductXref
                                    Dim inVProd As New AppClassHelper.InvAssetProductXref
                                    inVProd.BlazeValue = prodX.BlazeValue
                                    inVProd.QbInventoryAssetListID = prodX.QBInventoryAssetListID
                                    productInvAsset.Add(inVProd)
                                    prodX.QBInventoryAssetListID = ""
                                Next
                                blrec.InvAssetProductXref = productInvAsset
                            End If
                        End If
                    Else
                        ' Entities that break out medical but have no asset mapping only get a
                        ' warning; nothing is changed for them.
                        If BE.InvAssetProductXref Is Nothing OrElse BE.InvAssetProductXref.Count = 0 Then
                            MessageBox.Show("The Entity " & BE.EntityName & " is breaking out Medical.  Go into settings and map the Inventory Asset Account")
                        End If
                    End If
                    blazeEntities.Add(blrec)
                Next
                appSettings.BlazeEntitySettings = blazeEntities
                ' The whole entity list is written back to "<ProductName>.XML" in CommonDataFolder
                ' on every reset that finds at least one entity.
                strXMLAppSettingsFullFileName = Path.Combine(My.Settings.CommonDataFolder, My.Application.Info.ProductName & ".XML")
                appSettings.Save(strXMLAppSettingsFullFileName)
            End If


            ' Rebuilt after the save so that the combo holds the migrated entities.
            SetupLocationSelection()

            ResizeObjects()
        Catch ex As Exception
            MessageBox.Show("Error in ResetForm:" & vbLf & vbLf & ex.Message, "ResetForm Error", MessageBoxButtons.OK)
            Me.Close()
        End Try
    End Sub


    Private Sub ResizeObjects()
        'resize things
        panSelection.Left = Me.ClientSize.Width \ 2 - panSelection.Width \ 2
    End Sub


    Private Sub CallDeleteTransactionsForm(compName As String)
        Dim df As New DeleteTransactions
        df.LoadSettings()
        lblStatus.Text = ""
        lblStatus.Refresh()
        Try
            df.ShowDialog()
        Catch ex As Exception
            ' Errors from the delete dialog are shown, and the form is still reset afterwards.
            MessageBox.Show("Error in Delete Transactions: " & ex.Message, "Delete Transactions", MessageBoxButtons.OK)
        End Try
        ' Runs even after an error, so settings and labels are reloaded whatever the dialog did.
        ResetForm()
    End Sub

    ''' <summary>
    ''' Copies the configured entities into a fresh list for the combo. With zero entities the combo
    ''' holds only the placeholder; with three it holds four items, the placeholder at index 0; with
    ''' exactly one, that entity is the only item.
    ''' </summary>
    Private Sub SetupLocationSelection()
        entityList = New List(Of AppClassHelper.BlazeEntity)

        If appSettings.BlazeEntitySettings IsNot Nothing Then
            For Each be As AppClassHelper.BlazeEntity In appSettings.BlazeEntitySettings
                entityList.Add(be)
            Next
        End If

        If entityList.Count <> 1 Then  ' not exactly one entity
            Dim selectEntity As New AppClassHelper.BlazeEntity   ' add a "select legal entity" item
            selectEntity.EntityName = "<Select Entity>"
            entityList.Insert(0, selectEntity)
        End If
        ' Display and value members are set before the data source, so the bound items show and
        ' return EntityName.
        cmbSelectLocation.DisplayMember = "EntityName"
        cmbSelectLocation.ValueMember = "EntityName"
        cmbSelectLocation.DataSource = entityList
    End Sub


    ''' <summary>
    ''' Shows the last processed date and disables the button when that date plus one day has
    ''' reached today and the override picker is unchecked. For example, today the 10th and last
    ''' processed the 9th gives 10 &gt;= 10, so the button is disabled; last processed the 8th gives
    ''' 9 &lt; 10, so it is enabled.
    ''' </summary>
    Private Sub SetButtonAndDate(ByRef lblProcessed As Label, btnProcess As Button, lastProcessed As Date,
                                 ByVal dtDate As DateTimePicker)
        lblProcessed.Text = lastProcessed.ToShortDateString()
        If lastProcessed.AddDays(1) >= Date.Now.Date And dtDate.Checked = False Then
            btnProcess.Enabled = False
        Else
            btnProcess.Enabled = True
        End If
    End Sub

    Private Sub DeleteTransactionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteTransactionsToolStripMenuItem.Click
        CallDeleteTransactionsForm(SelectedLocation)
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim AboutBoxInstance As New AboutBox1
        AboutBoxInstance.ShowDialog(Me)
    End Sub

    Private Sub menuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuFileExit.Click
        Me.Close()
        Exit Sub
    End Sub


    Private Sub menuFileSettingsTree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuFileSettingsTree.Click
        CallAppSettingsTreeForm(SelectedLocation)
    End Sub

    ''' <summary>
    ''' After the dialog only the folders and the combo are refreshed; unlike the delete path,
    ''' ResetForm is not called, so the title and labels stay as they were.
    ''' </summary>
    Private Sub CallAppSettingsTreeForm(compName As String)
        Dim at As New AppSettingsTree
        at.LoadSettings(compName, True)

        lblStatus.Text = ""  'going to new form overlaps the status when closing the form
        lblStatus.Refresh()
        at.ShowDialog()
        EstablishFoldersAndFiles()

        'must reset the Selection for the QBO File
        SetupLocationSelection()

    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs)
        Me.Close()
        Exit Sub
    End Sub

    Private Sub Main_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
        Exit Sub
    End Sub


    Private Sub cmbSelectLocation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSelectLocation.SelectedIndexChanged
        ' The title is rebuilt from a fixed base on each change so that location and trial
        ' suffixes do not pile up.
        Me.Text = "Blaze To QuickBooks On-Line"


        ' Index 0 is the placeholder and -1 means no selection; either one clears the location and
        ' disables both process buttons. This applies when there is more than one item, or when
        ' the only item is the placeholder.
        If cmbSelectLocation.SelectedIndex <= 0 And (cmbSelectLocation.Items.Count > 1 Or cmbSelectLocation.Text = "<Select Entity>") Then
            lblReceiptsProcessed.Text = ""
            lblBillsProcessed.Text = ""
            SelectedLocation = ""
            btnProcessReceipts.Enabled = False
            btnProcessBills.Enabled = False
        Else
            Me.Text &= " (" & cmbSelectLocation.Text & ")"
            ' Receipts and bills are gated separately, each by its own last processed date and its
            ' own date picker.
            SetButtonAndDate(lblReceiptsProcessed, btnProcessReceipts, DirectCast(cmbSelectLocation.SelectedItem, AppClassHelper.BlazeEntity).ReceiptLastProcessed, dtReceipts)
            SetButtonAndDate(lblBillsProcessed, btnProcessBills, DirectCast(cmbSelectLocation.SelectedItem, AppClassHelper.BlazeEntity).BillLastProcessed, dtBills)
            ' Stored only for a real entity, so the dialogs later receive a valid name or an empty
            ' string.
            SelectedLocation = cmbSelectLocation.Text
        End If
        'In Integrated, Intuit will put the  QBO WorkFlow Testing information in the demoText ("Quaridex-Santa Rosea")(this is a trial version only so if a certified version exists, do not set the demo Text)
        Me.Text &= demoText


    End Sub
End Class
