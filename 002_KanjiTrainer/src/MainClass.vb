''' <summary>
''' Holds the shared configuration, loaded from config.xml in the application's startup folder, and
''' the main form. It starts the message loop on that form from an STA entry point.
''' </summary>
Public Class MainClass
    Public Shared myConfig As New CommonObjs.Config_Class(System.Windows.Forms.Application.StartupPath & "\config.xml")
    Public Shared myMainFrm As MainFrm
    <STAThread()> Public Shared Sub main()
        myMainFrm = New MainFrm
        System.Windows.Forms.Application.Run(KanjiTrainer.MainClass.myMainFrm)
    End Sub

End Class
