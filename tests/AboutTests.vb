''' <summary>
''' Checks the about box after a program start: its labels must show the assembly's product, version
''' and company, and the shared log's file.
''' </summary>
Public Class AboutTests
    Inherits ProgramTest

    <Test> Public Sub About_ShowsProductVersionCompanyAndLogFile()
        AsUser(Sub()
                   StartProgram()
                   Dim About As New Lorbeto.frmAbout(cLog)
                   Assert.AreEqual("AntiBrowser", About.lblProduct.Text)
                   Assert.AreEqual("Version 1.0.0.0", About.lblVersion.Text)
                   Assert.AreEqual("Lorbeto Software", About.lblCompany.Text)
                   ' This passes only if the started program logs into the test's own fresh data
                   ' folder.
                   StringAssert.Contains(DataFile("log.txt"), About.lblLogFile.Text)
               End Sub)
    End Sub

End Class
