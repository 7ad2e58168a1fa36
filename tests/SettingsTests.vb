''' <summary>
''' Checks that the shared settings object is one synchronized instance whose Save call completes
''' without throwing.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub DefaultIsOneSynchronizedInstanceThatSaves()
        Dim Settings = BlankFileGenerator.My.MySettings.Default
        Assert.Same(Settings, BlankFileGenerator.My.MySettings.Default)
        Assert.True(Settings.IsSynchronized)
        Settings.Save()
    End Sub

End Class
