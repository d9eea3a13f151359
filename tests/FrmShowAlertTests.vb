Imports Infragistics.Win

' Each test shows FrmShowAlert as the program does, with the command line it would get (index 0 is the program's path).
Public Class FrmShowAlertTests
    Implements IDisposable

    ''' <summary>
    ''' Sets the command line before Show so the form has it when it loads; DoEvents then runs
    ''' pending messages, so any alert opened during loading exists before the test looks.
    ''' </summary>
    Private Shared Function Started(ParamArray args() As String) As FrmShowAlert
        Dim form As New FrmShowAlert With {.cmdlinearg = args}
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Every open form other than FrmShowAlert counts as an alert, so earlier windows must be
    ''' disposed before the next scenario.
    ''' </summary>
    Private Shared Function Alerts() As Form()
        Return Application.OpenForms.OfType(Of Form)().Where(Function(f) TypeOf f IsNot FrmShowAlert).ToArray()
    End Function

    ''' <summary>
    ''' Finds the caption label by its top docking; Single throws if there is none or more than one.
    ''' </summary>
    Private Shared Function CaptionArea(ByVal alert As Form) As Label
        Return alert.Controls.OfType(Of Label)().Single(Function(l) l.Dock = DockStyle.Top)
    End Function

    ''' <summary>
    ''' Copies OpenForms first because disposing a form removes it from that collection. Tests also
    ''' call this mid-test to start a second scenario with no windows open.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each open In Application.OpenForms.OfType(Of Form)().ToArray()
            open.Dispose()
        Next
    End Sub

    <Fact>
    Public Sub FourArgumentsShowOneAlertAtBottomRightWithGreenOrRedCaption()
        ' After the path come message, caption, auto-close flag and a last flag: False gives a
        ' light green caption area at 9 points, and True gives red at 15.
        Dim form = Started("prog", "Disk almost full", "Backup", "True", "False")
        Dim alert = Assert.Single(Alerts())
        Dim area = Screen.PrimaryScreen.WorkingArea
        ' Only the right and bottom edges are compared, since Show places the window at area.Right
        ' - Width and area.Bottom - Height.
        Assert.Equal(New Point(area.Right, area.Bottom), New Point(alert.Right, alert.Bottom))
        ' Controls keep the order Show adds them in: message label first, then caption.
        Assert.Equal({"Disk almost full", "Backup"}, alert.Controls.Cast(Of Control)().Select(Function(c) c.Text))
        Assert.Equal(Color.LightGreen, CaptionArea(alert).BackColor)
        Assert.Equal(9.0F, form.Alerter.CaptionAreaAppearance.FontData.SizeInPoints)
        Dispose()

        form = Started("prog", "Disk almost full", "Backup", "True", "True")
        Assert.Equal(Color.Red, CaptionArea(Assert.Single(Alerts())).BackColor)
        Assert.Equal(15.0F, form.Alerter.CaptionAreaAppearance.FontData.SizeInPoints)
    End Sub

    <Fact>
    Public Sub AutoCloseArgumentReachesTheAlert()
        Dim form = Started("prog", "m", "c", "False", "False")
        Assert.Equal(DefaultableBoolean.False, form.Alerter.AutoClose)
        Dispose()

        form = Started("prog", "m", "c", "True", "False")
        Assert.Equal(DefaultableBoolean.True, form.Alerter.AutoClose)
        ' A delay of 1000000 ms keeps the close timer from firing during the test.
        Assert.Equal(1000000, form.Alerter.AutoCloseDelay)

        form.ShowAlert("m", "c", DefaultableBoolean.Default)
        Assert.Equal(DefaultableBoolean.Default, form.Alerter.AutoClose)
        ' Zero here makes Show fall back to its 7000 ms delay.
        Assert.Equal(0, form.Alerter.AutoCloseDelay)
    End Sub

    <Fact>
    Public Sub FewerThanFourArgumentsShowNoAlert()
        ' Three arguments after the path are too few, so no alert opens.
        Started("prog", "m", "c", "True")
        Assert.Empty(Alerts())
    End Sub

    <Fact>
    Public Sub MessageAloneGetsTheServiceCaptionAutoCloseAndGreen()
        Dim form = Started("prog")
        form.ShowAlert("Only a message")
        Dim alert = Assert.Single(Alerts())
        Assert.Equal("EVVEVO TACC service", CaptionArea(alert).Text)
        Assert.Equal(Color.LightGreen, CaptionArea(alert).BackColor)
        Assert.Equal(DefaultableBoolean.True, form.Alerter.AutoClose)
    End Sub

    <Fact>
    Public Sub UnreadableFlagThrowsInvalidCast()
        ' Mono's Windows Forms hands an exception from the Load handler to Application.ThreadException.
        Dim thrown As Exception = Nothing
        Dim handler As Threading.ThreadExceptionEventHandler = Sub(sender, e) thrown = e.Exception
        AddHandler Application.ThreadException, handler
        Try
            ' "yes" is not a Boolean string, so converting the flag fails.
            Started("prog", "m", "c", "yes", "False")
        Finally
            RemoveHandler Application.ThreadException, handler
        End Try
        Assert.IsType(Of InvalidCastException)(thrown)
    End Sub
End Class

Public Class ProgramTests
    <Fact>
    Public Sub ProgramEndsByItselfWithinTwoMinutes()
        Dim exe = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WindowsApplication2.exe")
        Using program = Process.Start("mono", """" & exe & """")
            ' Waits 130 seconds; a program still running is killed so it doesn't outlive the test
            ' run.
            Dim ended = program.WaitForExit(130000)
            If Not ended Then program.Kill()
            Assert.True(ended)
        End Using
    End Sub
End Class
