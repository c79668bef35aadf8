' Connects the form to the QuickBooks Online company linked to a BlazeEntity, reusing the open
' connection while the realm is unchanged. ConnectQBO decides whether to reconnect, builds a new
' helper and ticket, and passes them to ConnectToQBO. ConnectToQBO loads the stored tokens for the
' realm from appSettings, exchanges them through getAuthTicketInfo and saves the returned tokens.
' It reports the outcome through the shared QBORealmID, which ConnectQBO reads to set
' ActiveQBORealmID and the status label; an empty value means not connected.
Imports System.Threading.Thread
Imports Blaze_to_QBO.AppClassHelper

Partial Public Class Main

    Inherits Form

    Private Async Function ConnectQBO(entity As BlazeEntity) As Task
        ' Clearing ActiveQBORealmID makes the next check reconnect. For example, with active realm
        ' "A" and entity realm "B", it becomes "", and "" differs from the ticket's "A".
        If Not entity.QBORealmID.Equals(ActiveQBORealmID) AndAlso Not String.IsNullOrEmpty(ActiveQBORealmID) Then
            lblQBFileStatus.ForeColor = Color.Red
            lblQBFileStatus.Text = "Closing Connection"
            lblQBFileStatus.Refresh()
            ActiveQBORealmID = ""
        End If
        If _authTicketInfo Is Nothing OrElse ActiveQBORealmID <> _authTicketInfo.realmId Then
            _authTicketInfo = New QBOnlineHelper.QBOnlineHelper.AuthTicketInfo
            _qBOnlineHelper = New QBOnlineHelper.QBOnlineHelper(qboConnection.ClientID, qboConnection.ClientSecret, qboConnection.RedirectURL, qboEnvironment, qboConnection.QueryBaseURL, "", "")
            _authTicketInfo = Await ConnectToQBO(entity, _authTicketInfo, _qBOnlineHelper)
            Sleep(2000)
            ' An empty QBORealmID means the realm lookup or the token exchange failed.
            If String.IsNullOrEmpty(QBORealmID) Then
                lblQBFileStatus.ForeColor = Color.Red
                lblQBFileStatus.Text = "Not connected"
                lblQBFileStatus.Refresh()
            Else
                ActiveQBORealmID = QBORealmID
                lblQBFileStatus.ForeColor = Color.Green
                lblQBFileStatus.Text = entity.EntityName
                lblQBFileStatus.Refresh()
            End If
        End If
    End Function

    Private Async Function ConnectToQBO(entity As BlazeEntity, _authTicketInfo As QBOnlineHelper.QBOnlineHelper.AuthTicketInfo, _qBOnlineHelper As QBOnlineHelper.QBOnlineHelper) As Task(Of QBOnlineHelper.QBOnlineHelper.AuthTicketInfo)
        lblQBFileStatus.ForeColor = Color.Red
        lblQBFileStatus.Text = "Connecting to " & entity.EntityName
        lblQBFileStatus.Refresh()
        Dim appRealmID = entity.QBORealmID
        Dim appSettingsQBFileInfoList = appSettings.QBFileInfoList
        Dim qbFileInfo = appSettingsQBFileInfoList.Where(Function(x) x.QBPathOrRealm = appRealmID)
        ' Only a realm with exactly one settings entry is used. Zero or duplicate entries clear
        ' QBORealmID and return the ticket unchanged.
        If qbFileInfo.Count = 1 Then
            _authTicketInfo.realmId = qbFileInfo.Single.QBPathOrRealm
            _authTicketInfo.refreshToken = qbFileInfo.Single.RefreshToken
            _authTicketInfo.authTicket = qbFileInfo.Single.AuthTicket
            Try
                _authTicketInfo = Await _qBOnlineHelper.getAuthTicketInfo(_authTicketInfo)
                Sleep(2000)
                QBORealmID = _authTicketInfo.realmId
                ' Each Single re-runs the query over the same list and returns the stored entry,
                ' so the new tokens replace the old ones before the list is saved.
                qbFileInfo.Single.RefreshToken = _authTicketInfo.refreshToken
                qbFileInfo.Single.AuthTicket = _authTicketInfo.authTicket
                appSettings.QBFileInfoList = appSettingsQBFileInfoList
                appSettings.Save(strXMLAppSettingsFullFileName)

                ' checkedIn is set only after a successful check-in, so a failed call is tried
                ' again on a later connect.
                If Not checkedIn AndAlso entity.ShopKey IsNot Nothing Then
                    Dim achInfo As String = entity.EntityName & " - " & entity.ShopKey
                    If APIHelper.CheckinModule.GeneralProductActivity(achInfo, PRODID, isTestWebAPI, My.Settings.ZALROVIOUserName, "https://www.vendor.example") Then
                        checkedIn = True
                    End If
                End If
            Catch ex As Exception
                msg = "There was an error accessing QuickBooks Online " & vbLf & vbLf & ex.Message
                If ex.InnerException IsNot Nothing AndAlso Not String.IsNullOrEmpty(ex.InnerException.Message) Then
                    msg &= vbLf & vbLf & "Inner Exception: " & ex.InnerException.Message
                End If
                If Not hideGUI Then
                    MessageBox.Show(msg, "File Selection", MessageBoxButtons.OK)
                End If
                ' Any failure clears QBORealmID, so ConnectQBO shows "Not connected".
                QBORealmID = ""
            End Try
        Else
            QBORealmID = ""
        End If
        Return _authTicketInfo
    End Function

End Class
