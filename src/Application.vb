''' <summary>
''' Entry point of a WPF application: Main creates the Application, points its startup window at
''' frmMain.xaml, then runs the message loop until shutdown.
''' </summary>
Public Class Application
    Inherits System.Windows.Application

    Friend ReadOnly Property Info() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <System.Diagnostics.DebuggerHidden()> _
        Get
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()

        Me.StartupUri = New System.Uri("frmMain.xaml", System.UriKind.Relative)

    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.STAThreadAttribute()> _
    Public Shared Sub Main()
        Dim app As Application = New Application
        ' Must run before Run so that StartupUri is set when the first window opens.
        app.InitializeComponent()
        app.Run()
    End Sub

End Class
