' Cycles through the kanji list on a background thread, showing each kanji alone for 40% of the
' interval and then adding its reading and translation for the remaining 60%. Label updates are
' passed to the form's thread through ShowOnForm. The play/pause button flips a flag that the loop
' polls, and the loop's sleeps are skipped while it is false. Closing the form sets the abort
' flag, hides the tray icon and shows the main form again.
Option Strict Off
Option Explicit On 
Imports System.Threading

Public Class TrayModeFrm

    Private myIntervalSec As Integer = 10
    Private myKanjis As ArrayList
    Private myIndex As Integer = 0
    Private myActKanji As Kanji
    Private myShowDelayThread As Thread
    Private myPauseIcon As Bitmap
    Private myPlayIcon As Bitmap
    Private myIsPlaying As Boolean = True
    Private myAbortThread As Boolean = False
    ''' <summary>
    ''' Remembers which half of the cycle comes next, so after a pause the loop resumes where it
    ''' stopped instead of restarting the kanji.
    ''' </summary>
    Private myStepState As ShowState = ShowState.SHOW_KANJI

    Public Sub New(ByVal thisKanjis As ArrayList)
        MyBase.New()
        myKanjis = thisKanjis

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public WriteOnly Property TimerIntervalSec() As Integer
        Set(ByVal Value As Integer)
            myIntervalSec = Value
        End Set
    End Property

    Private Sub TrayModeFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Val turns non-numeric text into 0. This replaces any value set through TimerIntervalSec
        ' before the form loaded.
        myIntervalSec = Val(myConfig.GetValue("TrayModeIntSec", "10"))
        Try
            myPauseIcon = New Bitmap(IO.Path.Combine(Application.StartupPath, "pause.ico"))
            myPlayIcon = New Bitmap(IO.Path.Combine(Application.StartupPath, "play.ico"))
        Catch ex As Exception
            ' If loading fails, the icons stay Nothing, so the button shows no image after
            ' toggling.
            MsgBox("Error loading icon files !", MsgBoxStyle.Critical, "Error")
        End Try
        myShowDelayThread = New Thread(AddressOf DisplayReadTrans)
        myShowDelayThread.Start()
    End Sub

    Private Sub DisplayReadTrans()
        Do While Not myAbortThread
            If myIsPlaying Then
                If myIsPlaying And myStepState = ShowState.SHOW_KANJI Then
                    ' The list needs at least one entry, because index 0 is read on the first
                    ' pass.
                    myActKanji = CType(myKanjis.Item(myIndex), Kanji)
                    ShowOnForm(Sub()
                                   Label1.Text = myActKanji.FullName
                                   Label2.Text = ""
                                   Label3.Text = ""
                                   Me.Refresh()
                               End Sub)
                    ' Wraps the index around: with 3 kanjis, index 2 goes back to 0.
                    myIndex = IIf(myIndex >= myKanjis.Count - 1, 0, myIndex + 1)
                    myStepState = ShowState.SHOW_TRANSLATION
                End If
                If myIsPlaying Then
                    Thread.Sleep((myIntervalSec * 1000) * 0.4)
                End If
                ' If a pause began during the first sleep, the state stays SHOW_TRANSLATION, so
                ' the translation for the same kanji appears on resume.
                If myIsPlaying And myStepState = ShowState.SHOW_TRANSLATION Then
                    ShowOnForm(Sub()
                                   Label2.Text = spaceString(myActKanji.Reading)
                                   Label3.Text = myActKanji.Translation(myMainFrm.ActTransLangCode)
                                   Me.Refresh()
                               End Sub)
                    myStepState = ShowState.SHOW_KANJI
                End If
                If myIsPlaying Then
                    Thread.Sleep((myIntervalSec * 1000) * 0.6)
                End If

                Thread.Sleep(10)
            Else
                Thread.Sleep(10)
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Runs thisShow on the form's own thread, which owns the labels. Once the form closes or is
    ''' disposed nothing is shown, and the loop ends at its next check.
    ''' </summary>
    Private Sub ShowOnForm(ByVal thisShow As MethodInvoker)
        Try
            If Not myAbortThread Then Me.Invoke(thisShow)
        Catch ex As Exception When myAbortThread
        End Try
    End Sub

    ''' <summary>
    ''' Puts a space between characters, for example "abc" becomes "a b c".
    ''' </summary>
    Private Function spaceString(ByVal thisStr As String) As String
        Dim RetStr As String = ""
        Dim myChar As Char
        For Each myChar In thisStr.ToCharArray
            RetStr = RetStr & myChar & " "
        Next
        Return RetStr.TrimEnd()
    End Function

    Private Sub TrayModeFrm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The worker checks this flag at the top of each loop and in ShowOnForm, so it stops after
        ' its current sleep.
        myAbortThread = True
        myMainFrm.myIcon.Visible = False
        myMainFrm.Show()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If myIsPlaying Then
            ' The button image shows the action that a click will take next.
            Button1.Image = myPlayIcon
            myIsPlaying = False
        Else
            Button1.Image = myPauseIcon
            myIsPlaying = True
        End If
    End Sub

    Private Enum ShowState
        SHOW_KANJI = 0
        SHOW_TRANSLATION = 1
    End Enum
End Class
