''' <summary>
''' Lets the user move the main form's tab area by hand: loading this form undocks it, and each
''' arrow button then shifts it 25 pixels in that direction.
''' </summary>
Public Class Cursor_Form

    Private Sub Cursor_Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The layout puts a docked tab area back at once, so it is undocked to be moved.
        FrmMain.Tabs.Dock = DockStyle.None
    End Sub

    Private Sub btnUP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUP.Click
        With FrmMain
            ' Top is not clamped, so repeated clicks can move the tabs outside the visible area.
            .Tabs.Top = .Tabs.Top - 25
        End With
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        With FrmMain
            .Tabs.Top = .Tabs.Top + 25
        End With
    End Sub

    Private Sub btnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRight.Click
        With FrmMain
            .Tabs.Left = .Tabs.Left + 25
        End With
    End Sub

    Private Sub BtnLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLeft.Click
        With FrmMain
            .Tabs.Left = .Tabs.Left - 25
        End With
    End Sub
End Class
