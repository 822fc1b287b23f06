' Hosts a DotNetBar desktop alert behind a form placed off-screen, so a caller can block on
' ShowDialog until the alert closes or is clicked. Load shows the alert, using a default update
' message when none was set, and subscribes to the shared AlertClosed event. Both the close
' handler and the click callback hide the form, which ends the modal loop. The click path also
' sets Clicked for the caller to read afterwards, and Dispose removes the shared handler.
Imports System.Windows.Forms
Imports DevComponents.DotNetBar.Controls

Public Class frmInvisible

    Private _Clicked As Boolean
    Public Property Clicked() As Boolean
        Get
            Return _Clicked
        End Get
        Set(value As Boolean)
            _Clicked = value
        End Set
    End Property

    Public Message As String = Nothing
    Private Sub frmInvisible_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim myid As Long = 0
        ' AlertClosed is a shared event, so this subscription outlives the instance unless the
        ' Disposed handler removes it.
        AddHandler DevComponents.DotNetBar.Controls.DesktopAlert.AlertClosed, AddressOf AlertClosedEventHandler

        Dim myicon As New Bitmap(License.Logo, New Size(64, 64))
        If Message = "" Then Message = String.Format("Updates are available. Click to open {0} Update Window", MyPasswords.AlviRio_Name)
        ' Only the colour depends on whether MyPasswords.mLicense_MY is set; message, icon,
        ' position, id 0 and click callback are the same in both calls.
        If MyPasswords.mLicense_MY Is Nothing Then
            DesktopAlert.Show(Message, myicon, eDesktopAlertColor.Orange, eAlertPosition.BottomRight, 7,
                          myid, AddressOf AlertClicked)
        Else
            DesktopAlert.Show(Message, myicon, eDesktopAlertColor.Default, eAlertPosition.BottomRight, 7,
                          myid, AddressOf AlertClicked)
        End If

        Me.StartPosition = FormStartPosition.Manual
        Dim screenX As Integer? = Nothing
        Dim screenY As Integer? = Nothing
        ' Finds the smallest X and the smallest Y over all monitors, which may come from different
        ' screens; e.g. monitors at (-1920,0) and (0,-1080) give (-1920,-1080).
        For Each scr As Screen In Screen.AllScreens
            If screenX Is Nothing Then
                screenX = scr.Bounds.X
                screenY = scr.Bounds.Y
            Else
                If screenX > scr.Bounds.X Then
                    screenX = scr.Bounds.X
                End If
                If screenY > scr.Bounds.Y Then
                    screenY = scr.Bounds.Y
                End If
            End If

        Next
        ' Placing the form two widths and two heights beyond that top-left corner keeps it off
        ' every screen while it is shown modally.
        Me.Location = New Point(screenX - Me.Width * 2, screenY - Me.Height * 2)

    End Sub
    Private Sub frmInvisible_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler DevComponents.DotNetBar.Controls.DesktopAlert.AlertClosed, AddressOf AlertClosedEventHandler
    End Sub
    Private Sub AlertClosedEventHandler(sender As Object, args As DevComponents.DotNetBar.Controls.AlertClosedEventArgs)
        ' Let the top form closed
        Me.Hide()
    End Sub

    Private Sub AlertClicked(alertId As Long)
        ' Clicked on a Balloon tip
        Clicked = True
        ' Clicked must be set before hiding, because hiding returns control to the ShowDialog
        ' caller, which reads it.
        Me.Hide()
    End Sub

End Class
