' Shows a progress window with a title, a message label and a bar. A caller running a long task
' builds it with a title and a maximum, then calls UpdateMsg per step to change the text and
' advance the bar. ResetProgress starts the bar over. An icon set through the shared WindowIcon is
' applied to each instance as it loads.
Imports System.Windows.Forms

Public Class WorkingMsg
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal MyTitle As String, Optional ByVal MyProgressMax As Integer = 100)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'set the title of this box
        Me.Text = MyTitle
        ProgressBar1.Minimum = 0
        ProgressBar1.Value = 0
        ProgressBar1.Maximum = MyProgressMax
    End Sub

    Public WriteOnly Property ProgressMax() As Integer
        Set(ByVal NewProgressMax As Integer)
            ProgressBar1.Maximum = NewProgressMax
        End Set
    End Property

    Public WriteOnly Property WindowTitle() As String
        Set(ByVal NewTitle As String)
            Me.Text = NewTitle
        End Set
    End Property

    Private Shared MyWindowIcon As System.Drawing.Icon = Nothing
    Public Shared WriteOnly Property WindowIcon() As System.Drawing.Icon
        Set(ByVal NewWindowIcon As System.Drawing.Icon)
            MyWindowIcon = NewWindowIcon
        End Set
    End Property

    Sub UpdateMsg(Optional ByVal MyMsg As String = "", Optional ByVal DoProgress As Integer = 1)
        If MyMsg.Length > 0 Then
            Label1.Text = MyMsg
            Label1.Refresh()
        End If
        ' The new value must stay between Minimum and Maximum, or the ProgressBar throws
        ' ArgumentOutOfRangeException.
        ProgressBar1.Value += DoProgress
        ' Processing pending messages lets the window repaint while the caller's loop holds the UI
        ' thread.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Public Sub ResetProgress()
        ProgressBar1.Value = 0
    End Sub

    Private Sub WorkingMsg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If MyWindowIcon IsNot Nothing Then Me.Icon = MyWindowIcon
    End Sub
End Class
