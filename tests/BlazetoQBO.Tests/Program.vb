Imports System.IO

''' <summary>Sets the program up the way a start behind the licence check leaves it.</summary>
Friend Module Program

    Friend Const SampleRealm As String = "9341452846951000"

    Friend ReadOnly Property Settings As Blaze_to_QBO.My.MySettings
        Get
            Return Blaze_to_QBO.My.MySettings.Default
        End Get
    End Property

    ''' <summary>A new shared data folder, which also holds the user settings.</summary>
    Friend Function NewDataFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath, "BlazetoQBO.Tests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", folder)
        Settings.CommonDataFolder = folder
        AppMethodHelper.EstablishFoldersAndFiles()
        Return folder
    End Function

    ''' <summary>
    ''' A fresh copy of the sample QuickBooks Online company, and the application connection that
    ''' Main_Load makes after the licence check.
    ''' </summary>
    Friend Function UseSampleCompany() As String
        Dim folder = Path.Combine(NewDataFolder(), "QBOCompanies")
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(Program).Assembly.Location), "QBOCompanies", SampleRealm & ".json"), Path.Combine(folder, SampleRealm & ".json"))
        Environment.SetEnvironmentVariable("QBO_COMPANY_FOLDER", folder)
        AppMethodHelper.qboEnvironment = "Production"
        AppMethodHelper.qboConnection = APIHelper.CheckinModule.QBOApplicationConnection(76, False, False, "")
        AppMethodHelper.appSettings = New AppClassHelper.AppSettings(Settings.CommonDataFolder)
        Return folder
    End Function

    Private Function Company() As QBOnlineHelper.QBOnlineHelper
        Dim connection = AppMethodHelper.qboConnection
        Return New QBOnlineHelper.QBOnlineHelper(connection.ClientID, connection.ClientSecret, connection.RedirectURL, "Production", connection.QueryBaseURL, "", "")
    End Function

    Friend Function Query(Of T)(text As String) As List(Of T)
        Return Company.GetList(Of T)(text, New QBOnlineHelper.QBOnlineHelper.AuthTicketInfo With {.realmId = SampleRealm}, "")
    End Function

    ''' <summary>Adds an entity to the sample company, as another user of it would.</summary>
    Friend Function Store(Of T)(entity As T) As T
        Return Company.Add(New QBOnlineHelper.QBOnlineHelper.AuthTicketInfo With {.realmId = SampleRealm}, entity)
    End Function

    Friend Function ReadLog() As String
        Return If(File.Exists(AppMethodHelper.logFile), File.ReadAllText(AppMethodHelper.logFile), "")
    End Function

    ''' <summary>Calls one of the program's private methods, the way its own code calls it.</summary>
    Friend Function CallPrivate(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType.GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, args)
    End Function

    ''' <summary>The main window after a start behind the licence check: ResetForm has run.</summary>
    Friend Function ResetMain() As Main
        Blaze_to_QBO.My.MyProject.Forms.Main = Nothing
        Dim main = Blaze_to_QBO.My.MyProject.Forms.Main
        CallPrivate(main, "ResetForm")
        Return main
    End Function

    Friend Sub SetField(target As Object, name As String, value As Object)
        target.GetType.GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(target, value)
    End Sub

    ''' <summary>Raises a control's Click as a user's click would, also while its form is not shown.</summary>
    Friend Sub Click(control As Control)
        Dim ui = UiContext.Current
        CallPrivate(control, "OnClick", EventArgs.Empty)
        ui.WaitAll()
    End Sub

    ''' <summary>Changes a selection as a user's pick would, and waits for what it starts.</summary>
    Friend Sub Pick(list As ListControl, index As Integer)
        Dim ui = UiContext.Current
        list.SelectedIndex = index
        ui.WaitAll()
    End Sub
End Module
