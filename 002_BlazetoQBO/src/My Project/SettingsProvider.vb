Imports System.Configuration
Imports System.IO

Namespace My

    ''' <summary>
    ''' The user-scoped settings are kept by UserSettingsProvider, because Mono's own provider writes an
    ''' empty user.config and the next start would forget them.
    ''' </summary>
    <SettingsProvider(GetType(UserSettingsProvider))>
    Partial Friend NotInheritable Class MySettings
    End Class

    ''' <summary>
    ''' Keeps each setting as an element of user.config under the local application data folder,
    ''' in a subfolder for the company and the product.
    ''' </summary>
    Friend Class UserSettingsProvider
        Inherits SettingsProvider

        Public Overrides Property ApplicationName As String = "Blaze_to_QBO"

        Public Overrides Sub Initialize(name As String, config As Specialized.NameValueCollection)
            MyBase.Initialize(NameOf(UserSettingsProvider), config)
        End Sub

        Private Shared ReadOnly Property FileName As String
            Get
                Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                                    Application.Info.CompanyName, Application.Info.ProductName, "user.config")
            End Get
        End Property

        Public Overrides Function GetPropertyValues(context As SettingsContext, collection As SettingsPropertyCollection) As SettingsPropertyValueCollection
            Dim stored = If(File.Exists(FileName), XElement.Load(FileName), New XElement("settings"))
            Dim values As New SettingsPropertyValueCollection
            For Each setting As SettingsProperty In collection
                Dim value As New SettingsPropertyValue(setting)
                If stored.Element(setting.Name) IsNot Nothing Then value.SerializedValue = stored.Element(setting.Name).Value
                values.Add(value)
            Next
            Return values
        End Function

        Public Overrides Sub SetPropertyValues(context As SettingsContext, collection As SettingsPropertyValueCollection)
            Directory.CreateDirectory(Path.GetDirectoryName(FileName))
            Dim stored As New XElement("settings")
            For Each value As SettingsPropertyValue In collection
                stored.Add(New XElement(value.Name, value.PropertyValue))
            Next
            stored.Save(FileName)
        End Sub
    End Class
End Namespace
