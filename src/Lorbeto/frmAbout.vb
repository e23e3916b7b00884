Namespace Lorbeto

    ''' <summary>
    ''' Shows the program's name, version and company, and where its log is kept.
    ''' </summary>
    Public Class frmAbout

        Public Sub New(ByVal Log As Log)
            InitializeComponent()
            Dim Info As New ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
            Me.Text = "About " & Info.ProductName
            lblProduct.Text = Info.ProductName
            lblVersion.Text = "Version " & Info.Version.ToString
            lblCompany.Text = Info.CompanyName
            lblLogFile.Text = "Log file: " & Log.CurrentLogFilename
        End Sub

    End Class

End Namespace
