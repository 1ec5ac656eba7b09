Imports System.IO
Imports System.Security.Cryptography
Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net

Namespace SolvofenSystem

    ''' <summary>
    ''' Product names in captions, encryption and the log file (the state list is checked by the Setup job S1).
    ''' </summary>
    Public Class SystemInformationTests

        <Fact>
        Public Sub ProductNamesAreTheCaptionsOfEveryAliasAndOfTheAboutDialog()
            Assert.Equal("FARMS Report Viewer", SolvofenProductInformation.GetProductName(SolvofenProductCode.Common_Farms_Report_Viewer))
            Assert.Equal(SolvofenProductCode.Common_Farms_Report_Viewer, SolvofenProductCode.solvofenFarmsReportViewer)
            Assert.Equal("Parcel Builder", SolvofenProductInformation.GetProductName(SolvofenProductCode.SolvofenRSC))
            Assert.Equal("ParcelBuilder", SolvofenProductCode.PBA.ToString)
            Assert.StartsWith("FARMS Version ", SolvofenProductInformation.GetDisplayVersion(SolvofenProductCode.Farms, SolvofenVersionDisplayFormats.ProductName_VersionText_VersionNumber))

            ' The About form is created but never shown. Its captions are read and the form is
            ' then disposed.
            Using about As New SolvofenAboutForm(SolvofenProductCode.FARMS)
                Assert.Equal("About FARMS", about.Text)
                Assert.Equal("FARMS", about.LabelProductName.Text)
                Assert.Contains("Zenlalia", about.LabelCopyright.Text)
            End Using
        End Sub

        <Fact>
        Public Sub EncryptionRoundTripsUnderItsKeyAndFailsUnderAnother()
            Dim xml As String = "<FarmsOverlayLayer><Username>gis</Username><Password>p@ss|wörd</Password></FarmsOverlayLayer>"
            ' The key is the product code's name, "FARMS", the same string passed to Decrypt
            ' below.
            Dim encrypted As String = SolvofenEncryption.Encrypt(xml, SolvofenProductCode.FARMS.ToString)

            Assert.DoesNotContain("gis", encrypted)
            Assert.Equal(xml, SolvofenEncryption.Decrypt(encrypted, "FARMS"))
            ' A fresh IV each time: the same text never gives the same cipher text.
            Assert.NotEqual(encrypted, SolvofenEncryption.Encrypt(xml, "FARMS"))

            Dim wrongKeyResult As String = Nothing
            ' Decrypting under another key may either throw or return other text. A
            ' CryptographicException leaves the result Nothing, so both outcomes pass the
            ' inequality.
            Try
                wrongKeyResult = SolvofenEncryption.Decrypt(encrypted, SolvofenProductCode.MDM.ToString)
            Catch ex As CryptographicException
            End Try
            Assert.NotEqual(xml, wrongKeyResult)
        End Sub

        <Fact>
        Public Sub LogWritesErrorsWithStackTraceAndInfoAndShowsTheErrorWhenAsked()
            Dim logging As New SolvofenLogging(SolvofenProductCode.CbmAdmin)
            ' A fresh marker makes this test's lines unique in a log file that other runs may
            ' share.
            Dim marker As String = Guid.NewGuid.ToString("N")
            logging.LogInfo("note " & marker)
            Try
                Throw New InvalidOperationException("failure " & marker)
            Catch ex As Exception
                logging.LogError(ex, Nothing, False)
            End Try

            Dim text As String = File.ReadAllText(logging.LogFileName)
            Assert.Contains("INFO note " & marker, text)
            Assert.Contains("ERROR System.InvalidOperationException: failure " & marker, text)
            ' The test method's name in the log shows that the error entry carries a stack trace.
            Assert.Contains(NameOf(LogWritesErrorsWithStackTraceAndInfoAndShowsTheErrorWhenAsked), text)

            ' The driver exists before LogError shows its box, so its timer can record and close
            ' the modal message. The expected caption is the CbmAdmin product's name.
            Using driver As New Setup.SetupDialogDriver
                logging.LogError(New ApplicationException("shown " & marker), Nothing, True)
                Assert.Equal("CBM Admin: shown " & marker, driver.LastMessage)
            End Using
        End Sub

    End Class

End Namespace
