''' <summary>
''' Reads and writes the appSettings of the program's own .exe.config.
''' </summary>
Public Class AppconfigHelper

    ''' <summary>
    ''' The value of the key, read fresh from the file; "" when the key is missing.
    ''' </summary>
    Public Shared Function ReadConfigValue(key As String) As String
        Dim eintrag As KeyValueConfigurationElement = OpenConfig().AppSettings.Settings(key)
        Return If(eintrag Is Nothing, "", eintrag.Value)
    End Function

    ''' <summary>
    ''' Adds or updates the key and saves the file.
    ''' </summary>
    Public Shared Sub WriteConfigValue(key As String, value As String)
        Dim config As Configuration = OpenConfig()
        If config.AppSettings.Settings(key) Is Nothing Then
            config.AppSettings.Settings.Add(key, value)
        Else
            config.AppSettings.Settings(key).Value = value
        End If
        config.Save(ConfigurationSaveMode.Modified)
    End Sub

    Private Shared Function OpenConfig() As Configuration
        Return ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
    End Function

End Class
