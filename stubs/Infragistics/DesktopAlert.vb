' Stand-in for Infragistics' desktop alert (UltraDesktopAlert): no registry here serves Infragistics,
' so this small replacement holds only the members that FrmShowalert.vb uses. Show opens a plain
' alert window; images, animation, tiling and dragging are left out.

Namespace Infragistics.Win

    Public Enum DefaultableBoolean
        [Default]
        [True]
        [False]
    End Enum

    Public Class FontData
        Public Property SizeInPoints As Single
    End Class

    Public Class Appearance
        Public Property BackColor As Color
        Public ReadOnly Property FontData As New FontData
    End Class

End Namespace

Namespace Infragistics.Win.Misc

    Public Enum DesktopAlertStyle
        Office2007
    End Enum

    Public Enum AnimationSpeed
        Fast
    End Enum

    Public Enum MultipleWindowDisplayStyle
        Tiled = 2
    End Enum

    Public Enum AnimationScrollDirection
        BottomToTop = 1
    End Enum

    Public Class UltraDesktopAlertShowWindowInfo
        Public Property Caption As String
        Public Property Text As String
    End Class

    Public Class UltraDesktopAlert
        ' The Office2007 style's factory delay, used when AutoCloseDelay is 0.
        Private Const FactoryDelay As Integer = 7000

        Public Property Style As DesktopAlertStyle
        Public Property ImageSize As Size
        Public Property CaptionAreaImageSize As Size
        Public Property MultipleWindowDisplayStyle As MultipleWindowDisplayStyle
        Public Property AutoCloseDelay As Integer
        Public Property AnimationSpeed As AnimationSpeed
        Public Property AutoClose As DefaultableBoolean
        Public Property AllowMove As DefaultableBoolean
        Public Property AnimationScrollDirectionAutoClose As AnimationScrollDirection
        Public Property AnimationScrollDirectionShow As AnimationScrollDirection
        Public ReadOnly Property CaptionAreaAppearance As New Appearance
        Public ReadOnly Property CaptionAppearance As New Appearance
        Public ReadOnly Property TextAppearance As New Appearance
        Public Property Opacity As Double

        ' Opens the alert window at the bottom right of the primary screen, with the settings as they are now.
        Public Sub Show(ByVal info As UltraDesktopAlertShowWindowInfo)
            Dim window As New Form With {.FormBorderStyle = FormBorderStyle.None, .TopMost = True, .ShowInTaskbar = False,
                .StartPosition = FormStartPosition.Manual, .Size = New Size(320, 110), .Opacity = Opacity}
            Dim area = Screen.PrimaryScreen.WorkingArea
            window.Location = New Point(area.Right - window.Width, area.Bottom - window.Height)

            ' The caption area takes its height from its own font; the caption is written in CaptionAppearance's font where that is set.
            Dim caption As New Label With {.Dock = DockStyle.Top, .Text = info.Caption, .BackColor = CaptionAreaAppearance.BackColor,
                .Font = New Font(window.Font.FontFamily, CaptionAreaAppearance.FontData.SizeInPoints, FontStyle.Bold)}
            caption.Height = caption.Font.Height + 8
            If CaptionAppearance.FontData.SizeInPoints > 0 Then
                caption.Font = New Font(caption.Font.FontFamily, CaptionAppearance.FontData.SizeInPoints, FontStyle.Bold)
            End If
            Dim text As New Label With {.Dock = DockStyle.Fill, .Text = info.Text, .BackColor = Color.White,
                .Font = New Font(window.Font.FontFamily, TextAppearance.FontData.SizeInPoints)}
            window.Controls.Add(text)
            window.Controls.Add(caption)

            If AutoClose <> DefaultableBoolean.False Then
                Dim closer As New Timer With {.Interval = If(AutoCloseDelay = 0, FactoryDelay, AutoCloseDelay), .Enabled = True}
                AddHandler closer.Tick, Sub() window.Close()
                AddHandler window.FormClosed, Sub() closer.Dispose()
            End If
            window.Show()
        End Sub
    End Class

End Namespace
