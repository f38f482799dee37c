' Configures a Windows PC for the eduroam wireless network from one form. On load it reads the
' first command-line argument, checks admin rights, picks an XP or Windows 7 path from the OS name
' and looks for a bundled root CA certificate in the machine Root store. The install then runs
' either from Button2 or, with -unattended, straight from Load. Both paths delete any old profile,
' install the certificate if it is missing, write a profile XML to the temp folder, import it and
' clean up. The Windows 7 path uses netsh, while the XP path extracts a bundled tool, uses it to
' read the wireless card GUID into the shared GUID field and passes that GUID to the tool; the
' string fields such as argument, OS, admin and cert_status carry state between steps, so the Load
' checks must run before either run_process method.
Imports System.IO
Imports System.Math

Public Class Form1
    ''' <summary>
    ''' Each name starts with a backslash because it is appended directly to temp_location, which
    ''' has no trailing separator, giving for example &lt;Temp&gt;\GUID.txt.
    ''' </summary>
    Dim guidfile As String = "\GUID.txt" 'Nothing more than a temporary file
    Dim xml_file As String = "\temp.xml" 'Temporary xml file created during the install
    Dim bin_file As String = "\WLAN.exe" 'Temporary binary tool file used to grab GUID
    Dim AddTrustCert As String = "\AddTrust.pem" 'Temporary root CA to install
    Dim temp_location As String = My.Computer.FileSystem.SpecialDirectories.Temp
    ''' <summary>
    ''' OS holds "XP" or "W7", while admin and cert_status hold the strings "true" or "false" rather
    ''' than Booleans and are compared as text elsewhere.
    ''' </summary>
    Dim OS As String
    Dim argument As String
    Dim admin As String
    Dim cert_status As String
    Dim Cert_Issuer As String
    ''' <summary>
    ''' Filled only by create_GUID_XP and read by the XP delete and import steps.
    ''' </summary>
    Public GUID As String = ""

    ''' <summary>
    ''' Only the first argument is kept and any others are ignored; with none the field becomes an
    ''' empty string, so the "-unattended" and "-help" comparisons simply fail.
    ''' </summary>
    Sub check_arguments()
        Try
            If My.Application.CommandLineArgs.Count > 0 Then
                argument = My.Application.CommandLineArgs.Item(0)
            Else
                argument = ""
            End If
        Catch
        End Try
    End Sub

    Private Sub check_admin()
        ' The result is kept as text in admin so cert_installation can choose between the machine
        ' and the current-user Root store.
        If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
            RichTextBox2.AppendText("Current user have admin privileges" & vbCrLf)
            admin = "true"
        Else
            RichTextBox2.AppendText("Current user do not have admin privileges" & vbCrLf)
            admin = "false"
        End If
    End Sub


    Private Sub Check_cert()
        ' Searches the LocalMachine Root store for certificates whose issuer name matches, and the
        ' True argument returns only certificates that pass validation; only the last match's
        ' issuer is kept, which is enough because the field is only tested for being non-empty.
        Dim x509store As New System.Security.Cryptography.X509Certificates.X509Store(Security.Cryptography.X509Certificates.StoreName.Root, Security.Cryptography.X509Certificates.StoreLocation.LocalMachine)
        Try
            x509store.Open(Security.Cryptography.X509Certificates.OpenFlags.ReadOnly)
            Dim collection As Security.Cryptography.X509Certificates.X509Certificate2Collection
            collection = x509store.Certificates.Find(Security.Cryptography.X509Certificates.X509FindType.FindByIssuerName, "AddTrust External CA Root", True)
            For Each cert As Security.Cryptography.X509Certificates.X509Certificate2 In collection
                Cert_Issuer = cert.Issuer
            Next
        Catch ex As Exception
            RichTextBox2.AppendText("No cert installed" + ex.Message & vbCrLf)
        Finally
            x509store.Close()
        End Try
        ' An unset Cert_Issuer is Nothing, and VB compares Nothing as equal to "", so no match or
        ' a failed open leads to cert_status "false".
        If Not Cert_Issuer = "" Then
            RichTextBox2.AppendText("AddTrust External CA root certificate installed" & vbCrLf)
            cert_status = "true"
        Else
            RichTextBox2.AppendText("AddTrust External CA root certificate is NOT installed" & vbCrLf)
            cert_status = "false"
        End If

    End Sub

    Private Sub cert_installation()
        ' Runs only when Check_cert found nothing. The certificate is written to temp, added to
        ' the store that fits the user's rights and removed after a pause of 3 s here plus 3 s
        ' inside delete_cert; if admin were neither value, the file would still be created and
        ' deleted without touching any store.
        If cert_status = "false" Then
            create_cert()
            If admin = "true" Then
                Add_cert_admin()
            ElseIf admin = "false" Then
                Add_cert_user()
            End If
            Threading.Thread.Sleep(3000)
            delete_cert()
        Else
        End If
    End Sub


    Private Sub create_cert()
        Try
            ' Passing False overwrites any existing file of that name; write errors are swallowed,
            ' after which the Add_cert methods fail to load the file and log the error.
            My.Computer.FileSystem.WriteAllBytes(temp_location & AddTrustCert, My.Resources.AddTrust, False)

        Catch
        End Try
    End Sub

    Private Sub Add_cert_admin()
        'Install AddTrust External CA Root to LocalMachine\Root
        RichTextBox2.AppendText("Installing AddTrust Certificate to root" & vbCrLf)
        Me.Refresh()
        Try
            ' Opening LocalMachine\Root for writing needs admin rights, which is why only admin
            ' users reach this method.
            Dim x509store As New System.Security.Cryptography.X509Certificates.X509Store(Security.Cryptography.X509Certificates.StoreName.Root, Security.Cryptography.X509Certificates.StoreLocation.LocalMachine)
            x509store.Open(Security.Cryptography.X509Certificates.OpenFlags.ReadWrite)
            Dim CaCert As New System.Security.Cryptography.X509Certificates.X509Certificate2(temp_location & AddTrustCert)
            x509store.Add(CaCert)
            x509store.Close()
        Catch ex As Exception
            RichTextBox2.AppendText("Error: " & ex.Message & vbCrLf)
        End Try
    End Sub


    Private Sub Add_cert_user()
        'Install AddTrust External CA Root to CurrentUser\Root
        RichTextBox2.AppendText("Installing AddTrust Certificate to current user" & vbCrLf)
        Me.Refresh()
        Try
            ' The CurrentUser Root store is used for users without admin rights.
            Dim x509store As New System.Security.Cryptography.X509Certificates.X509Store(Security.Cryptography.X509Certificates.StoreName.Root, Security.Cryptography.X509Certificates.StoreLocation.CurrentUser)
            x509store.Open(Security.Cryptography.X509Certificates.OpenFlags.ReadWrite)
            Dim CaCert As New System.Security.Cryptography.X509Certificates.X509Certificate2(temp_location & AddTrustCert)
            x509store.Add(CaCert)
            x509store.Close()
        Catch ex As Exception
            RichTextBox2.AppendText("Error: " & ex.Message & vbCrLf)
        End Try
    End Sub


    Private Sub detectOS()

        'Detects OS is XP or W7 due to compatibility issues and handles the correct settings later
        'Write detected OS type to the richtextbox
        Dim fullOSName = My.Computer.Info.OSFullName
        ' Any OS name without "XP" is treated as W7, so every later Windows version follows the
        ' netsh path.
        If fullOSName.Contains("XP") Then
            RichTextBox2.AppendText("Detected OS: Windows XP" & vbCrLf)
            OS = "XP"
            ' On XP the picture is moved 2 pixels up; this is a layout adjustment only.
            PictureBox1.Location = New Point(PictureBox1.Location.X, PictureBox1.Location.Y - 2)
            PictureBox1.Refresh()
        Else
            RichTextBox2.AppendText("Detected OS: Windows 7" & vbCrLf)
            OS = "W7"
        End If
        Me.Refresh()

    End Sub

    Private Sub Create_Binary_XP_tool()
        'Create temp XP binary in the temp folder.
        Try
            ' Failures are swallowed; if the tool is not written, the cmd call in create_GUID_XP
            ' finds no GUID line and no card is reported.
            My.Computer.FileSystem.WriteAllBytes(temp_location & bin_file, My.Resources.WLAN, False)

        Catch
        End Try
    End Sub

    Private Sub create_xml_W7()
        ' Both create_xml methods write to the same temp path, so only one profile file exists at
        ' a time; the pause with refreshes only keeps the log visible.
        Try
            RichTextBox2.AppendText("Creating necessary objects." & vbCrLf)
            Me.Refresh()
            Threading.Thread.Sleep(1000)
            Me.Refresh()
            'Create temporary xml. Content from integrated resource-file global_w7.xml for W7
            System.IO.File.WriteAllText(temp_location & xml_file, My.Resources.global_w7)

        Catch ex As Exception
            RichTextBox2.AppendText(ex.Message)
        End Try
    End Sub

    Private Sub create_xml_XP()
        Try
            RichTextBox2.AppendText("Creating necessary objects." & vbCrLf)
            Me.Refresh()
            Threading.Thread.Sleep(1000)
            Me.Refresh()
            'Create temporary xml. Content from integrated resource-file global_xp.xml for XP
            System.IO.File.WriteAllText(temp_location & xml_file, My.Resources.global_xp)

        Catch ex As Exception
            RichTextBox2.AppendText(ex.Message)
        End Try
    End Sub


    Private Sub delete_cert()
        ' Called after the certificate has been added, so the file is no longer needed; deletion
        ' errors, for example when the file was never written, are ignored.
        Threading.Thread.Sleep(3000)
        Try
            My.Computer.FileSystem.DeleteFile(temp_location & AddTrustCert)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub delete_xml()
        ' Runs after the import and, when not unattended, only after Form2 is closed, because the
        ' import shows Form2 modally.
        RichTextBox2.AppendText("Cleaning up" + vbCrLf)
            Me.Refresh()
            Threading.Thread.Sleep(1000)
        Try
            My.Computer.FileSystem.DeleteFile(temp_location & xml_file)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub delete_bin()
        Threading.Thread.Sleep(1000)
        ' Both deletes share one Try, so if removing the tool fails the GUID file is left in
        ' place.
        Try
            My.Computer.FileSystem.DeleteFile(temp_location & bin_file)
            My.Computer.FileSystem.DeleteFile(temp_location & guidfile)
        Catch ex As Exception
        End Try
    End Sub


    Private Sub create_GUID_XP()
        'Using the modified netswi tool to get wireless card GUID
        Try
            Dim p As System.Diagnostics.Process
            Dim pinfo As System.Diagnostics.ProcessStartInfo
            ' cmd runs the tool with ei, keeps only lines containing GUID through a
            ' case-insensitive find and redirects them into the GUID file; the outer quotes around
            ' the whole command let cmd /C keep the inner quoted paths intact.
            pinfo = New System.Diagnostics.ProcessStartInfo("cmd.exe", "/C "" """ & temp_location & bin_file & """ ei | find /I ""GUID"" > """ & temp_location & guidfile & """ """)
            pinfo.WindowStyle = ProcessWindowStyle.Hidden
            p = Process.Start(pinfo)
            ' WaitForExit(3000) returns after at most 3 s whether or not cmd has finished.
            p.WaitForExit(3000)
        Catch ex As Exception
            RichTextBox2.AppendText("ERROR: " & ex.Message & vbCrLf)
            Exit Sub
        End Try
        Try
            ' Dir returns an empty string when the file does not exist, and in that case GUID
            ' keeps its earlier value.
            If Not Dir(temp_location & guidfile) = "" Then
                Dim objReader As New System.IO.StreamReader(temp_location & guidfile)
                GUID = objReader.ReadLine
                objReader.Close()
                Dim linesplit() As String
                ' Only the text between the first and second colon is kept, with spaces removed:
                ' "GUID : {AB}" gives "{AB}". An empty file makes ReadLine return Nothing, so
                ' there is no second part, the error is swallowed and GUID stays Nothing, which
                ' run_process_XP treats as no card.
                linesplit = Strings.Split(GUID, ":")
                GUID = Replace(linesplit(1), " ", "")
            Else
                Exit Sub
            End If
        Catch
        End Try
    End Sub

    Private Sub delete_eduroam_XP()
        Try
            RichTextBox2.AppendText("Deleting old eduroam configuration if exists" & vbCrLf)
            RichTextBox2.Refresh()

            Dim p As System.Diagnostics.Process
            Dim pinfo As System.Diagnostics.ProcessStartInfo
            ' The GUID is passed unquoted between the verb and the profile name; up to 10 s is
            ' allowed and any failure is ignored, so the import still runs.
            pinfo = New System.Diagnostics.ProcessStartInfo(("""" & temp_location & bin_file & """"), "dp " & GUID & " eduroam")
            pinfo.WindowStyle = ProcessWindowStyle.Hidden
            p = Process.Start(pinfo)
            p.WaitForExit(10000)


        Catch
        End Try
    End Sub

    Private Sub import_eduroam_XP()
        Try
            RichTextBox2.AppendText("Imports SSID: eduroam with correct settings for Windows XP" & vbCrLf)
            RichTextBox2.Refresh()
            Dim p As System.Diagnostics.Process
            Dim pinfo As System.Diagnostics.ProcessStartInfo
            ' The XML path is quoted because the temp folder path can contain spaces.
            pinfo = New System.Diagnostics.ProcessStartInfo(("""" & temp_location & bin_file & """"), "sp " & GUID & " """ & temp_location & xml_file & """")
            pinfo.WindowStyle = ProcessWindowStyle.Hidden
            p = Process.Start(pinfo)
            p.WaitForExit(10000)
            Threading.Thread.Sleep(1000)
            RichTextBox2.AppendText("SSID: eduroam imported. " & vbCrLf)
            RichTextBox2.AppendText("All done " & vbCrLf)
            RichTextBox2.ScrollToCaret()
            ' In unattended mode no dialog is shown, so the run can finish without user input;
            ' otherwise Form2 blocks here until it is closed.
            If argument = "-unattended" Then
            Else
                Form2.StartPosition = FormStartPosition.CenterParent
                Form2.ShowDialog()
            End If
        Catch ex As Exception
            ' On error Button1 is re-enabled so the user can still close the app.
            Button1.Enabled = True
            RichTextBox2.AppendText("Error: " & ex.Message & vbCrLf)
        End Try
    End Sub

    Private Sub delete_eduroam_W7()
        'Deletes the possible old eduroam configuration
        Try
            RichTextBox2.AppendText("Deleting old eduroam configuration if exists" + vbCrLf)
            Me.Refresh()
            Threading.Thread.Sleep(1000)
            Me.Refresh()
            Dim p As System.Diagnostics.Process
            'Error codes from netsh are suppressed
            Dim pinfo As System.Diagnostics.ProcessStartInfo
            ' netsh is given up to 6 s and its exit code is not read, so a missing old profile
            ' does not stop the install.
            pinfo = New System.Diagnostics.ProcessStartInfo("netsh", "wlan delete profile eduroam")
            pinfo.WindowStyle = ProcessWindowStyle.Hidden
            p = Process.Start(pinfo)
            p.WaitForExit(6000)


            Threading.Thread.Sleep(1000)
            Me.Refresh()
        Catch ex As Exception
            RichTextBox2.AppendText(ex.Message)
            Button1.Enabled = True
        End Try
    End Sub

    Private Sub import_eduroam_W7()
        Try
            RichTextBox2.AppendText("Imports SSID: eduroam with correct settings for Windows 7" + vbCrLf)
            Me.Refresh()
            Threading.Thread.Sleep(1000)
            Me.Refresh()
            Dim p As System.Diagnostics.Process
            'Error codes from netsh are suppressed
            Dim pinfo As System.Diagnostics.ProcessStartInfo
            ' user=all adds the profile for all users of the machine rather than only the current
            ' one.
            pinfo = New System.Diagnostics.ProcessStartInfo("netsh", "wlan add profile filename=""" & temp_location & xml_file & """ user=all")
            pinfo.WindowStyle = ProcessWindowStyle.Hidden
            p = Process.Start(pinfo)
            p.WaitForExit(6000)


            Threading.Thread.Sleep(1000)
            Me.Refresh()
            RichTextBox2.AppendText("SSID: eduroam imported. " + vbCrLf)
            RichTextBox2.AppendText("All done " + vbCrLf)
            RichTextBox2.ScrollToCaret()
            If argument = "-unattended" Then
            Else
                Form2.StartPosition = FormStartPosition.CenterParent
                Form2.ShowDialog()
            End If
        Catch ex As Exception
            RichTextBox2.AppendText(ex.Message)
            Button1.Enabled = True
        End Try

    End Sub



    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Refresh()
        check_arguments()
        check_admin()

        ' -unattended hides the form, and -help shows the usage and ends the app; any other
        ' argument leads to a normal interactive run.
        If argument = "-unattended" Then
            Me.Hide()
        ElseIf argument = "-help" Then
            MsgBox("Command line options: -unattended | For quiet install", MsgBoxStyle.OkOnly)
            End
        Else
        End If
        check_arguments()
        detectOS()
        Check_cert()
        Me.Refresh()

        ' In unattended mode the whole install runs from Load, and the run_process methods end the
        ' app afterwards, so the form is never used.
        If argument = "-unattended" Then
            If OS = "W7" Then
                run_process_W7()
            Else
                Create_Binary_XP_tool()
                create_GUID_XP()
                run_process_XP()
            End If

        Else
        End If

    End Sub

    ''' <summary>
    ''' Button1 ends the process at once; the run methods disable it while working and enable it
    ''' again afterwards.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        End
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If OS = "W7" Then
            run_process_W7()
        Else
            ' The tool must be extracted and the GUID read before run_process_XP, which checks
            ' GUID first.
            Create_Binary_XP_tool()
            create_GUID_XP()
            run_process_XP()
        End If
    End Sub


    Private Sub run_process_W7()
        If argument = "-unattended" Then
            Me.Hide()
        Else
        End If
        ' Button2 stays disabled after the run, so the install can be started only once per
        ' session.
        Button2.Enabled = False
        Button1.Enabled = False
        Me.Refresh()
        delete_eduroam_W7()
        cert_installation()
        create_xml_W7()
        import_eduroam_W7()
        Me.Refresh()
        Form2.Refresh()
        delete_xml()
        Button1.Enabled = True

        ' End stops the app at once, since no user is there to close it.
        If argument = "-unattended" Then
            End
        Else
        End If
    End Sub

    Private Sub run_process_XP()
        If argument = "-unattended" Then
            Me.Hide()
        Else
        End If
        If GUID = "" Then
            ' Without a GUID nothing is installed: the message is logged, the buttons stay enabled
            ' and unattended runs end here.
            RichTextBox2.AppendText("Can´t find any wireless card in your computer" + vbCrLf)
            If argument = "-unattended" Then
                End
            Else
            End If
            Exit Sub
        End If
        Button2.Enabled = False
        Button1.Enabled = False

        delete_eduroam_XP()
        cert_installation()
        Me.Refresh()

        create_xml_XP()
        import_eduroam_XP()

        Me.Refresh()
        Form2.Refresh()
        delete_xml()
        ' delete_bin removes both the tool and the GUID file, so it runs last, after every step
        ' that uses the tool.
        delete_bin()


        Button1.Enabled = True
        RichTextBox2.ScrollToCaret()

        If argument = "-unattended" Then
            End
        Else
        End If

    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        Try
            ' Opens the default mail client through a mailto link; any failure, such as a missing
            ' mail handler, is ignored.
            System.Diagnostics.Process.Start("mailto:wlan.support@campus-help.example")
        Catch
        End Try

    End Sub

End Class
