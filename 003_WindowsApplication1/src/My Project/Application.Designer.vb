Option Strict On
Option Explicit On

Namespace My

    ' Settings of the Visual Basic application framework (the values of Application.myapp):
    ' Form1 is the main form and SplashScreen1 its splash screen.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
            ' The splash screen stays only while Form1 is being built, not the default 2 seconds.
            Me.MinimumSplashScreenDisplayTime = 0
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.WindowsApplication1.Form1
            ' Started with /PR, Form1 shows itself and loads the project in its constructor, so its
            ' Load is over before the framework waits for it to hide the splash screen.
            If Me.MainForm.Visible Then Me.HideSplashScreen()
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateSplashScreen()
            Me.SplashScreen = Global.WindowsApplication1.SplashScreen1
        End Sub
    End Class
End Namespace
