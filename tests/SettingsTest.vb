''' <summary>
''' Runs the application, closes its first open form once the message loop goes idle, and checks
''' that the shared settings object raised SettingsSaving exactly once.
''' </summary>
Public Class SettingsTest

    <Fact>
    Public Sub SettingsAreSavedWhenTheMainWindowIsClosed()
        Dim settings = My.Settings
        Assert.Same(My.MySettings.Default, settings)
        Assert.True(settings.IsSynchronized)
        Dim saves = 0
        AddHandler settings.SettingsSaving, Sub() saves += 1
        Dim closeWindow As EventHandler = Sub()
                                              ' Unhooks itself first so the close runs on only the
                                              ' first idle tick.
                                              RemoveHandler Application.Idle, closeWindow
                                              My.Application.OpenForms(0).Close()
                                          End Sub
        AddHandler Application.Idle, closeWindow
        ' Blocks until the form closes and the application shuts down.
        My.Application.Run(New String() {})
        Assert.Equal(1, saves)
    End Sub
End Class
