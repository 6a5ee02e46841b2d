''' <summary>
''' Tests the settings form's OK and Cancel menu items against the reader config file that Fixture
''' provides. Each test drives the form's default instance and then checks its properties and the
''' file text. Dispose runs after each test, clears that instance and disposes the fixture.
''' </summary>
Public Class SettingsTests
    Implements IDisposable
    Private fx As New Fixture

    <Fact>
    Public Sub OkWritesTheScreenToTheConfigAndKeepsOtherKeys()
        Dim settings As Wis2.Form3 = Wis2.My.MyProject.Forms.Form3
        settings.Show()
        settings.CheckBox1.Checked = True
        settings.CheckBox3.Checked = True
        settings.NumericUpDown1.Value = 7
        settings.MenuItem1.PerformClick()

        ' Checking CheckBox3 is expected to turn into NextReverse 1 on OK, while the Cancel test
        ' expects 0.
        Assert.Equal(1, settings.NextReverse)
        Dim config As String = IO.File.ReadAllText(Fixture.ReaderConfig)
        Assert.Contains("<add key=""NextReverse"" value=""1"" />", config)
        Assert.Contains("<add key=""SkipRegex""", config)
        ' A new instance, not the default one, makes LoadSettings read the values back from the
        ' config file.
        Dim reloaded As New Wis2.Form3
        reloaded.LoadSettings()
        Assert.True(reloaded.RLChangeFlag)
        Assert.Equal(7, reloaded.RLScrollAmount)
        Assert.Equal(1, reloaded.NextReverse)
    End Sub

    <Fact>
    Public Sub CancelLeavesTheConfigAndSettings()
        Dim before As String = IO.File.ReadAllText(Fixture.ReaderConfig)
        Dim settings As Wis2.Form3 = Wis2.My.MyProject.Forms.Form3
        settings.Show()
        settings.CheckBox3.Checked = True
        settings.MenuItem2.PerformClick()

        Assert.Equal(0, settings.NextReverse)
        Assert.Equal(before, IO.File.ReadAllText(Fixture.ReaderConfig))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Setting a My.Forms default instance to Nothing disposes it, so the next test gets a
        ' freshly created form.
        Wis2.My.MyProject.Forms.Form3 = Nothing
        fx.Dispose()
    End Sub
End Class
