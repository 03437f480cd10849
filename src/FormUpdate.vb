' Fetches a version string from the address in My.Settings.UpdateAddress as soon as the form
' loads, compares it with the running application's version, and shows the result in labels. The
' fetched text is split on dots: parts 0 to 2 decide whether a newer version exists, part 3 is
' only displayed, and part 4 is shown as the release date. When a newer version is found, the
' update button is revealed, and clicking it opens a fixed web page in the browser.
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.ServicePointManager
Imports System.Windows.Forms.Application

Public Class FormUpdate

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'Set special fonts... these settings only needed if default settings are not good enough
        With System.Drawing.SystemFonts.MessageBoxFont
            ' The form and Panel1 keep the message box font's face and style but take fixed sizes
            ' of 9 and 9.75 points.
            Me.Font = New Font(.Name, 9, .Style)
            Panel1.Font = New Font(.Name, 9.75, .Style)
        End With

    End Sub

    Private Sub FormUpdate_Load(sender As Object, e As EventArgs) Handles Me.Load
        CheckForUpdates()
    End Sub


    Private Sub CheckForUpdates()
        Dim installedVersion() As String = Split(Application.ProductVersion, ".")
        Dim newVersionAvailable As Boolean
        Dim onlineVersions() As String

        'NOTE: This routine will change if the number of digits in version numbers changes

        'Get local version numbers and display
        LabelInstalledVersion.Text = "Installed version:   " & Application.ProductVersion
        ' Cleared up front so that no release date shows if the fetch or the parsing fails.
        LabelReleaseDate.Text = String.Empty


        Try

            'Read the version file
            Dim webClient As New System.Net.WebClient
            ' SecurityProtocol is shared by the whole process, so this setting also applies to any
            ' later connections made elsewhere in the application.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12
            Dim url As New Uri(My.Settings.UpdateAddress)

            Dim sr As New StreamReader(webClient.OpenRead(url))
            Dim sData As String = sr.ReadToEnd
            sr.Close()


            If sData <> "" Then

                'Extract version numbers and dates
                onlineVersions = Split(sData, ".")

                ' Compares major, then minor, then build, moving on to a part only when all
                ' earlier parts are equal; e.g. installed 7.2.5 against online 7.3.0 sets the flag
                ' at the minor step, while 7.2.5 against 7.2.5 leaves it False.
                If CInt(onlineVersions(0)) > CInt(installedVersion(0)) Then
                    newVersionAvailable = True
                ElseIf CInt(onlineVersions(0)) = CInt(installedVersion(0)) Then
                    If CInt(onlineVersions(1)) > CInt(installedVersion(1)) Then
                        newVersionAvailable = True
                    ElseIf CInt(onlineVersions(1)) = CInt(installedVersion(1)) Then
                        If CInt(onlineVersions(2)) > CInt(installedVersion(2)) Then
                            newVersionAvailable = True
                        End If
                    End If
                End If

                LabelLatestVersion.Text = "Latest version available:   " & onlineVersions(0) & "." & onlineVersions(1) & "." & onlineVersions(2) & "." & onlineVersions(3)
                LabelReleaseDate.Text = "Release date:   " & onlineVersions(4)
                LabelReleaseDate.Visible = True

                If newVersionAvailable Then
                    LabelUpdateAvailable.Text = "An updated version is available."
                    ButtonGetUpdate.Visible = True
                Else
                    LabelUpdateAvailable.Text = "You have the latest version."
                End If
            Else
                LabelUpdateAvailable.Text = String.Empty
                LabelLatestVersion.Text = "Unable to retrieve version information."
            End If


        Catch ex As Exception
            ' Reached by network errors and also by malformed text: fewer than five dot-separated
            ' parts, or a non-numeric value in the first three, throws and ends up here.
            LabelUpdateAvailable.Text = String.Empty
            LabelLatestVersion.Text = "Unable to retrieve version information."
        Finally
        End Try

    End Sub

    Private Sub ButtonGetUpdate_Click(sender As Object, e As EventArgs) Handles ButtonGetUpdate.Click
        Dim aUri As New System.Uri("http://www.zallalor.com/math/new7.aspx")
        Utilities.OpenInBrowser(aUri)
    End Sub

End Class
