' Shows one desktop alert built from command-line arguments, then disposes the form once the clock
' reaches a minute stored at load. On load, with more than four arguments, the message, caption,
' auto-close flag and red-caption flag go to ShowAlert. ShowAlert first resets the shared alert
' settings through Initialize_alert, then applies its own overrides. A timer compares the current
' minute with the stored one on each tick.
Imports Infragistics.Win.Misc
Imports Infragistics.Win

Public Class FrmShowAlert
    Public cmdlinearg() As String = Environment.GetCommandLineArgs
    Dim STtime
    Public WithEvents Alerter As New UltraDesktopAlert
    Dim showInfo As New UltraDesktopAlertShowWindowInfo

    Public Sub Initialize_alert()
        Alerter.Style = DesktopAlertStyle.Office2007
        Alerter.ImageSize = New Size(0, 0)
        Alerter.CaptionAreaImageSize = New Size(0, 0)
        Alerter.MultipleWindowDisplayStyle = MultipleWindowDisplayStyle.Tiled
        Alerter.AutoCloseDelay = 7000
        Alerter.AnimationSpeed = AnimationSpeed.Fast
        Alerter.AutoClose = DefaultableBoolean.True
        Alerter.AllowMove = DefaultableBoolean.False
        Alerter.AnimationScrollDirectionAutoClose = AnimationScrollDirection.BottomToTop
        Alerter.AnimationScrollDirectionShow = AnimationScrollDirection.BottomToTop
        Alerter.CaptionAreaAppearance.BackColor = Color.LightGreen
        Alerter.CaptionAppearance.FontData.SizeInPoints = 10
        Alerter.TextAppearance.FontData.SizeInPoints = 9
        Alerter.Opacity = 0.9

    End Sub

    Public Sub ShowAlert(ByVal msg As String, Optional ByVal Caption As String = "EVVEVO TACC service", Optional ByVal Alrt_Auto_close As DefaultableBoolean = DefaultableBoolean.True, Optional ByVal cap_color_red As Boolean = False)
        ' Runs on every call, so each alert starts from the base style before the lines below
        ' override the delay, auto-close and caption colour.
        Initialize_alert()

        showInfo.Caption = Caption
        showInfo.Text = msg
        ' Default gives a delay of 0, while True and False both give 1000000, replacing the 7000
        ' set in Initialize_alert. The load path passes only True or False.
        If Alrt_Auto_close = DefaultableBoolean.Default Then
            Alerter.AutoCloseDelay = 0
        Else
            Alerter.AutoCloseDelay = 1000000
        End If
        Alerter.AutoClose = Alrt_Auto_close

        If cap_color_red = True Then
            Alerter.CaptionAreaAppearance.BackColor = Color.Red
            Alerter.CaptionAreaAppearance.FontData.SizeInPoints = 15
        Else
            Alerter.CaptionAreaAppearance.BackColor = Color.LightGreen
            Alerter.CaptionAreaAppearance.FontData.SizeInPoints = 9
        End If

        Application.DoEvents()
        Alerter.Show(showInfo)
        Application.DoEvents()
    End Sub

    Private Sub FrmShowAlert_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If cmdlinearg.Length > 4 Then
            Dim autoclose As Boolean
            Dim captionRed As Boolean

            ' Index 0 is the program path, so the message sits at index 1. CBool throws on text it
            ' cannot convert.
            autoclose = CBool(cmdlinearg(3))
            captionRed = CBool(cmdlinearg(4))

            ShowAlert(cmdlinearg(1), cmdlinearg(2), If(autoclose, DefaultableBoolean.True, DefaultableBoolean.False), captionRed)
        End If

        ' The "hh" format is 12-hour. Loaded at 13:58, STtime is "02:00", and the tick at 14:00
        ' formats to the same "02:00", so the two match.
        STtime = Format(DateAdd(DateInterval.Minute, 2, Now()), "hh:mm")
        Tim.Enabled = True
    End Sub

    Private Sub Tim_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tim.Tick
        If STtime = Format(Now(), "hh:mm") Then
            Me.Dispose()
        End If
    End Sub
End Class
