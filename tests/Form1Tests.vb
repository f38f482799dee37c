Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports System.Windows.Forms
Imports eduroam_import
Imports Xunit

''' <summary>
''' Drives the program's own Form1. The test command gives the run a fresh $TMPDIR and
''' $NETSH_PROFILES, with stubs/ first on PATH, so netsh is the stand-in that keeps profiles there.
''' </summary>
Public Class Form1Tests
    ''' <summary>
    ''' Looked up by thumbprint in the Root store, where the start test first removes it and later
    ''' expects it back after the click.
    ''' </summary>
    Const AddTrustThumbprint As String = "02FAF3E291435468607857694DF5E45B68851868"
    ReadOnly temp As String = Path.GetTempPath()
    ReadOnly storedProfile As String = Path.Combine(Environment.GetEnvironmentVariable("NETSH_PROFILES"), "eduroam.xml")

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with no stored profile;
    ''' File.Delete does nothing if the file is absent.
    ''' </summary>
    Public Sub New()
        File.Delete(storedProfile)
    End Sub

    ''' <summary>
    ''' Showing the form lets the tests read the status text in RichTextBox2 and click its buttons.
    ''' </summary>
    Private Function ShowForm1() As Form1
        Dim form As New Form1()
        form.Show()
        Return form
    End Function

    Private Function RootStore(form As Form1) As X509Store
        ' The store location follows the admin status line: LocalMachine for an admin, CurrentUser
        ' otherwise.
        Dim location = If(form.Controls("RichTextBox2").Text.Contains("Current user have admin privileges"), StoreLocation.LocalMachine, StoreLocation.CurrentUser)
        Dim store As New X509Store(StoreName.Root, location)
        store.Open(OpenFlags.ReadWrite)
        Return store
    End Function

    <Fact>
    Public Sub Start_shows_the_three_status_lines()
        Using form = ShowForm1()
            Dim text = form.Controls("RichTextBox2").Text
            Assert.Matches("Current user (have|do not have) admin privileges", text)
            Assert.Contains("Detected OS: Windows 7", text)
            Assert.Contains("AddTrust External CA root certificate is NOT installed", text)
        End Using
    End Sub

    <Fact>
    Public Sub Start_button_installs_profile_and_certificate_then_shows_Form2()
        Using form = ShowForm1(), store = RootStore(form)
            ' Removing any existing copy means the later NotEmpty check can only pass if the click
            ' installed it.
            For Each cert In store.Certificates.Find(X509FindType.FindByThumbprint, AddTrustThumbprint, False)
                store.Remove(cert)
            Next
            ' Clicks OK on Form2 once it shows, as a user would.
            Dim dialogShown = False
            ' This WinForms timer ticks on the UI thread, so it fires only while messages are
            ' pumped during the click, such as by a modal Form2.
            Using timer As New Timer With {.Interval = 500}
                AddHandler timer.Tick, Sub()
                                           ' Only a visible Form2 counts.
                                           Dim dialog = Application.OpenForms.OfType(Of Form2)().FirstOrDefault(Function(f) f.Visible)
                                           If dialog IsNot Nothing Then
                                               dialogShown = True
                                               dialog.AcceptButton.PerformClick()
                                           End If
                                       End Sub
                timer.Start()
                DirectCast(form.Controls("Button2"), Button).PerformClick()
            End Using

            Assert.True(dialogShown)
            ' The expected profile is the global_w7 resource text, matching the Windows 7 status
            ' line.
            Dim global_w7 = New Resources.ResourceManager("eduroam_import.Resources", GetType(Form1).Assembly).GetString("global_w7")
            Assert.Equal(global_w7, File.ReadAllText(storedProfile))
            ' Reopening the store makes it read the certificates again after the install.
            store.Close()
            store.Open(OpenFlags.ReadOnly)
            Assert.NotEmpty(store.Certificates.Find(X509FindType.FindByThumbprint, AddTrustThumbprint, False))
            Assert.Contains("All done", form.Controls("RichTextBox2").Text)
            ' Both temporary files must be gone once the install finishes.
            Assert.False(File.Exists(Path.Combine(temp, "temp.xml")))
            Assert.False(File.Exists(Path.Combine(temp, "AddTrust.pem")))
            ' After success, Button2 is disabled and Button1 is enabled.
            Assert.False(form.Controls("Button2").Enabled)
            Assert.True(form.Controls("Button1").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Unattended_installs_the_profile_and_ends_by_itself()
        ' The assembly path is quoted so that a path with spaces stays one argument to mono.
        Using program = Process.Start("mono", """" & GetType(Form1).Assembly.Location & """ -unattended")
            ' WaitForExit returns False after 60000 ms, so the test fails if the program does not
            ' end by itself.
            Assert.True(program.WaitForExit(60000))
        End Using
        Assert.True(File.Exists(storedProfile))
    End Sub

    <Fact>
    Public Sub XP_path_without_a_wireless_card_changes_nothing()
        Using form = ShowForm1()
            ' Form1 detects XP only on Windows XP; cmd.exe is missing here, so no card GUID is read.
            GetType(Form1).GetField("OS", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(form, "XP")
            ' With OS set to XP, the click must stop early.
            DirectCast(form.Controls("Button2"), Button).PerformClick()

            ' No profile is written and Button2 stays enabled.
            Assert.Contains("Can´t find any wireless card", form.Controls("RichTextBox2").Text)
            Assert.False(File.Exists(storedProfile))
            Assert.True(form.Controls("Button2").Enabled)
        End Using
    End Sub
End Class
