Imports System.IO
Imports System.Data.SqlClient
Imports Telerik.WinControls
Imports SpreadsheetGear
Imports Telerik.WinControls.Localization

Module Main

    <STAThread>
    Sub main()
        ' Set first so that every RadMessageBox shown later, including startup errors, uses the
        ' French button captions.
        LocalizationProvider(Of RadMessageLocalizationProvider).CurrentProvider = New InterfaceLocalisation
        '## Vérifier qu'une ancienne installation existe
        '## Si oui RECUPERER les informations dans le WINIDini.xml
        '## Si oui recréer le WINIDini.xml
        Try
            ' Migration happens only once: as soon as the new folder exists, the old one is
            ' ignored. CopyDirectory with overwrite False copies the previous settings folder as a
            ' whole.
            If Directory.Exists(OldAppDataFolderForWinID) And Not Directory.Exists(AppDataFolderForWinID) Then
                RadMessageBox.Show("Win ID VERSION 4 INSTALLEE." & dblcrlf & "Vos données de paramétrage vont être copiées dans les paramètres de Win ID Version 5", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Info)
                My.Computer.FileSystem.CopyDirectory(OldAppDataFolderForWinID, AppDataFolderForWinID, False)
            End If
            If Not Directory.Exists(AppDataFolderForWinID) Then Directory.CreateDirectory(AppDataFolderForWinID)

            ' A missing settings file is created empty and given default addresses, a 300-second
            ' SQL timeout and DeleteOldTarif. It is then written through SerializeIni, which
            ' reports success with the exact string "OK".
            If Not File.Exists(AppDataFolderForWinID & "WinIDini.xml") Then
                File.Create(AppDataFolderForWinID & "WinIDini.xml").Close()
                IniElements.WebAdressForTarif = "http://tarif.pricing.example/tarifidV7/"
                IniElements.WebAdressForElecID = "http://tarif.pricing.example/ElecIDV7/"
                IniElements.SqlTimeOut = 300
                IniElements.DeleteOldTarif = True

                ResultFromFunction = SerializeIni()
                If ResultFromFunction <> "OK" Then
                    RadMessageBox.Show("IMPOSSIBLE DE CREER LE FICHIER INI.", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error, "Véfrifiez l'accès à votre profil utilisateur")
                    ' Returning from main here ends the program before any form is shown.
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            ' Any exception while preparing the profile folder stops startup in the same way.
            RadMessageBox.Show("ERREUR PROFIL UILISATEUR.", "WIN ID", MessageBoxButtons.OK, RadMessageIcon.Error, ex.Message)
            Exit Sub
        End Try
        ' CreateDirectory does nothing if Temp already exists; an older setup file is removed
        ' first, so only a fresh download can be found there.
        Directory.CreateDirectory(TempFolder)
        If File.Exists(TempFolder & "WinID_setup.exe") Then File.Delete(TempFolder & "WinID_setup.exe")
        ' Without the network the setup is missing, and VerifyNewVersion reports it below.
        Try
            My.Computer.Network.DownloadFile("http://www.pricing.example/medias/winid_Setup.exe", TempFolder & "WinID_setup.exe")
        Catch ex As Exception
        End Try

        ' VerifyNewVersion reports through its text. A result containing "ERROR" shows the
        ' details, one containing "NEW_VERS" offers the update, and anything else lets startup
        ' continue silently.
        ResultFromFunction = VerifyNewVersion()
        If ResultFromFunction.Contains("ERROR") Then
            RadMessageBox.Show("impossible de vérifier les nouvelles versions du logiciel", "ERREUR", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)
        ElseIf ResultFromFunction.Contains("NEW_VERS") Then
            If RadMessageBox.Show("Une nouvelle version de l'installation WIN ID est disponible voulez vous la télécharger" & dblcrlf & "Voulez-vous l'installer ?", "WIN ID", MessageBoxButtons.YesNo, RadMessageIcon.Question) = DialogResult.Yes Then
                ' End stops the whole process at once, so the rest of startup is skipped while the
                ' setup is opened.
                System.Diagnostics.Process.Start("http://www.pricing.example/MEDIAS/WinID_Setup.exe")
                End
            Else : RadMessageBox.Show("La nouvelle version de Win ID est disponible dans votre répertoire de téléchargement")
            End If
        End If


        '## Sérialiser les informations dans un objet
        ResultFromFunction = DeserializeIni()
        ' A failed read only warns; startup continues with whatever values IniElements currently
        ' holds.
        If ResultFromFunction <> "OK" Then RadMessageBox.Show("IMPOSSIBLE DE LIRE LE FICHIER DE CONFIGURATION", "ATTENTION", MessageBoxButtons.OK, RadMessageIcon.Error, ResultFromFunction)

        'Configure la base de données Tarif Tarif_ID V7

        If IniElements.TarifV7_DB_AuthMode = "SQL" Then
            ' AuthMode "SQL" uses the login and password from the settings; any other value,
            ' including an empty one, uses Windows integrated security. MultipleActiveResultSets
            ' lets several readers stay open on this single connection.
            cnxTarifV7.ConnectionString = "Data Source=" & IniElements.TarifV7_DB_Server & ";database=" & IniElements.TarifV7_DB_Name & ";UID=" & IniElements.TarifV7_DB_User & ";PWD=" & IniElements.TarifV7_DB_Pass & ";Persist Security Info=true;MultipleActiveResultSets = True;"
        Else
            cnxTarifV7.ConnectionString = "Data Source=" & IniElements.TarifV7_DB_Server & ";database=" & IniElements.TarifV7_DB_Name & ";Integrated Security=true;Persist Security Info=true;MultipleActiveResultSets = True;"
        End If
        If IniElements.TransferElecIDV7 Then    'Configure la base de données ElecID V7
            If IniElements.ElecIDV7_DB_AuthMode = "SQL" Then
                ' This connection string has no MultipleActiveResultSets, so cnxElecIDV7 supports
                ' only one active result set at a time.
                cnxElecIDV7.ConnectionString = "Data Source=" & IniElements.ElecIDV7_DB_Server & ";database=" & IniElements.ElecIDV7_DB_Name & ";UID=" & IniElements.ElecIDV7_DB_User & ";PWD=" & IniElements.ElecIDV7_DB_Pass & ";Persist Security Info=true;"
            Else
                cnxElecIDV7.ConnectionString = "Data Source=" & IniElements.ElecIDV7_DB_Server & ";database=" & IniElements.ElecIDV7_DB_Name & ";Integrated Security=true;Persist Security Info=true;"
            End If
        End If
        RemoteDbName = "TARIFID_SOURCE"
        ' With RemoteDbName "TARIFID_SOURCE" this gives "[SOURCE_TARIF].[TARIFID_SOURCE]", a
        ' bracketed two-part name.
        CompleteRemoteDBName = "[SOURCE_TARIF].[" & RemoteDbName & "]"

        If IniElements.TransferElecIDV7 Then    'Configure la base de données ElecID V7
            GenSqlCmd = New SqlClient.SqlCommand
            GenSqlCmd.Connection = cnxElecIDV7
            ' Each settings row is written in its own Try, so a failing statement does not stop
            ' the following ones, and its error is discarded. If Open raises a SqlException, the
            ' later statements fail too and are swallowed the same way.
            Try
                cnxElecIDV7.Open()
                GenSqlCmd.CommandText = "INSERT INTO SettingsTable (VariableName, VariableText) VALUES ('#BASEKIND#','PUBLIC')"
                GenSqlCmd.ExecuteNonQuery()
            Catch ex As SqlException
            End Try
            Try
                GenSqlCmd.CommandText = "INSERT INTO SettingsTable (VariableName, VariableText) VALUES ('#REQUESTEDDLL#','EidClass.DLL')"
                GenSqlCmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                GenSqlCmd.CommandText = "INSERT INTO SettingsTable (VariableName, VariableText) VALUES ('#PROVIDER#','GALTENEX')"
                GenSqlCmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                ' This row and TREESTRUCTUREBOUND store a number in VariableValue; the other rows
                ' use VariableText.
                GenSqlCmd.CommandText = "INSERT INTO SettingsTable (VariableName, VariableValue) VALUES ('#PROTECTED#',0)"
                GenSqlCmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                GenSqlCmd.CommandText = "INSERT INTO SettingsTable (VariableName, VariableText) VALUES ('#PRODUCTID#','EID')"
                GenSqlCmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                ' Insert, then update: whether or not the insert succeeds, the update leaves
                ' TREESTRUCTUREBOUND at 2.
                GenSqlCmd.CommandText = "INSERT INTO SettingsTable (VariableName, VariableValue) VALUES ('TREESTRUCTUREBOUND',2)"
                GenSqlCmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                GenSqlCmd.CommandText = "UPDATE SettingsTable SET VariableValue = 2 WHERE VariableName = 'TREESTRUCTUREBOUND'"
                GenSqlCmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            ' Closed and disposed here, so later code must open cnxElecIDV7 again itself.
            cnxElecIDV7.Close()
            GenSqlCmd.Dispose()
        End If


        ' Runs only while the old equivalence workbook is present. That workbook is deleted at the
        ' end, so the conversion happens once.
        If File.Exists(IniElements.ElecIDV7Folder & "Equiv_ElecIDV7.xlsx") Then
            RadMessageBox.Show("Il existe un fichier d'équivalences dans le répertoire Elec ID. Celui-ci va etre convertis au nouveau format en conservant les équivalences existantes" & dblcrlf & "Vous pouvez éditer le nouveau fichier pour le compléter. Les equivalences se présentent à présent sous forme de code fabricant simple à saisir en colonne D du tableau d'équivalence", "INFORMATION", MessageBoxButtons.OK, RadMessageIcon.Info)
            ' The new template arrives as a Base64 text file. It is decoded into Equiv_V2.xlsx,
            ' and the intermediate .htm is then removed.
            Functions.DownloadFile(IniElements.WebAdressForElecID & "Equiv_V2.htm", IniElements.ElecIDV7Folder & "Equiv_V2.htm", False, False)
            Functions.DecodeFromBase64(IniElements.ElecIDV7Folder & "Equiv_V2.htm", IniElements.ElecIDV7Folder & "Equiv_V2.xlsx")
            File.Delete(IniElements.ElecIDV7Folder & "Equiv_V2.htm")

            Dim wbSource As IWorkbook = Factory.GetWorkbook(IniElements.ElecIDV7Folder & "Equiv_ElecIDV7.xlsx")
            Dim wbTemplate As IWorkbook = Factory.GetWorkbook(IniElements.ElecIDV7Folder & "Equiv_V2.xlsx")
            Dim wsSource As IWorksheet = wbSource.Sheets(0)
            Dim wsTemplate As IWorksheet = wbTemplate.Sheets(0)

            Dim RowSource As IRange = Nothing
            Dim EachTemplateCodeFab As String
            Dim LastSourceCodeFab As String = Nothing
            Dim ActualSourceCodeFab As String = Nothing
            Dim SourceEquivRow As Int16 = 0
            ' Template data rows start at row 5. For each code in column C, the whole source used
            ' range is searched for a cell whose value equals it exactly, ignoring case.
            For CountRowForEquiv = 5 To wsTemplate.UsedRange.RowCount + 1
                EachTemplateCodeFab = wsTemplate.Cells("C" & CountRowForEquiv).Value
                RowSource = wsSource.UsedRange.Find(EachTemplateCodeFab, wsSource.UsedRange, FindLookIn.Values, LookAt.Whole, SearchOrder.ByRows, SearchDirection.Next, False)
                If Not IsNothing(RowSource) Then
                    ' SpreadsheetGear row indexes are zero-based; adding 1 gives the one-based row
                    ' used in addresses such as "D" & SourceEquivRow, e.g. index 9 becomes row 10.
                    SourceEquivRow = RowSource.Rows.Row + 1

                    LastSourceCodeFab = wsSource.Cells("D" & SourceEquivRow).Value
                    ' Both codes are cut at the first "[" and trimmed, e.g. "ABC 12 [X]" becomes
                    ' "ABC 12", so any trailing bracketed text is ignored in the comparison.
                    LastSourceCodeFab = Split(LastSourceCodeFab, "[")(0).Trim
                    ActualSourceCodeFab = wsSource.Cells("B" & SourceEquivRow).Value
                    ActualSourceCodeFab = Split(ActualSourceCodeFab, "[")(0).Trim
                    ' Only a column-D code that differs from column B is copied into template
                    ' column D; when they are equal the template row stays unchanged.
                    If LastSourceCodeFab <> ActualSourceCodeFab Then wsTemplate.Cells("D" & CountRowForEquiv).Value = LastSourceCodeFab
                End If
            Next
            ' The template is saved under its own name, and the source is closed without saving
            ' before both old files are deleted.
            wbTemplate.Save()
            wbTemplate.Close()
            wbSource.Close()
            If File.Exists(IniElements.ElecIDV7Folder & "Equiv_ElecIDV7.xlsx") Then File.Delete(IniElements.ElecIDV7Folder & "Equiv_ElecIDV7.xlsx")
            If File.Exists(IniElements.ElecIDV7Folder & "Equiv_ElecIDV7.htm") Then File.Delete(IniElements.ElecIDV7Folder & "Equiv_ElecIDV7.htm")
        End If

        ' Registered only for the lifetime of the main dialog and removed after it closes.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf MyResolveEventHandler
        ' Set before the form is shown, so assembly resolution while the form is in use looks in
        ' this folder.
        PathWereQDVIsInstalled = GetQdvInstallFolder()

        Dim FrmMain As New FrmMain
        FrmMain.ShowDialog()

        RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf MyResolveEventHandler

    End Sub

    Public Function MyResolveEventHandler(ByVal sender As Object, ByVal args As System.ResolveEventArgs) As System.Reflection.Assembly

        'Assembly: QupilexV2JM, Version=2.0.4821.13278, Culture=neutral, PublicKeyToken=null
        Dim assemblyPath As String = PathWereQDVIsInstalled & "\" & args.Name.Substring(0, args.Name.IndexOf(",")) & ".dll"
        'YAT-6644: il faut bien gérer les ressources (libéllés dans des fichiers externes ...)
        If assemblyPath.Contains(".resources") Then
            ' Requests for satellite resources return Nothing, so the runtime uses its own
            ' fallback instead of looking for them in this folder.
            Return Nothing
        End If

        ' Returning Nothing for a missing file leaves the load failure to the runtime's normal
        ' handling.
        If Not File.Exists(assemblyPath) Then Return Nothing
        Return System.Reflection.Assembly.LoadFrom(assemblyPath)

    End Function

    ''' <summary>
    ''' Looks for a development layout first: if the folder two or three levels above the executable
    ''' is named WinID_V5 (case ignored), a bin folder is computed relative to it. Otherwise the
    ''' fixed Program Files folder is returned.
    ''' </summary>
    Private Function GetQdvInstallFolder() As String
        Dim result As String = Nothing
        Dim pathWinIDStartupPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

        ' E.g. with startup path X\WinID_V5\bin\Debug, "..\.." resolves to X\WinID_V5 and this
        ' branch matches; an extra platform level such as bin\x86\Debug needs the three-level test
        ' below.
        If (System.IO.Path.GetFileName(System.IO.Path.GetFullPath(System.IO.Path.Combine(pathWinIDStartupPath, "..\.."))).ToLower() = "WinID_V5".ToLower()) Then
            'mode developpement : dans le répertoire du code source, la config dll
            result = "..\..\..\..\..\QDV_Main\QDV_Main\bin\"
        ElseIf (System.IO.Path.GetFileName(System.IO.Path.GetFullPath(System.IO.Path.Combine(pathWinIDStartupPath, "..\..\.."))).ToLower() = "WinID_V5".ToLower()) Then
            result = "..\..\..\..\..\..\QDV_Main\QDV_Main\bin\"
        End If

        If result IsNot Nothing Then
            'QDV7.exe is not in bin but in bin/X86/Debug or Release
            result = System.IO.Path.GetFullPath(System.IO.Path.Combine(pathWinIDStartupPath, result))
            If IO.Directory.Exists(result) Then
                If (pathWinIDStartupPath.ToLower.Contains("\x86\")) Then
                    result = System.IO.Path.Combine(result, "x86")
                End If
                If (pathWinIDStartupPath.ToLower().EndsWith("\Debug".ToLower())) Then
                    result = System.IO.Path.Combine(result, "Debug")
                ElseIf (pathWinIDStartupPath.ToLower().EndsWith("\Release".ToLower())) Then
                    result = System.IO.Path.Combine(result, "Release")
                End If
                ' The development folder is used only if the expected executable is actually
                ' there; every other outcome falls through to the fixed path.
                If (System.IO.File.Exists(System.IO.Path.Combine(result, "QDV7.exe"))) Then
                    Return result
                End If
            End If
        End If
        Return "C:\Program Files\QDV 7"
    End Function

    ''' <summary>
    ''' Parses the same registry command as SearchForQDV7Folder; any exception, including a missing
    ''' key, makes it return the exception message text.
    ''' </summary>
    Friend Function ReadQdvFoldersV7() As String
        Dim QDVKey As Microsoft.Win32.RegistryKey
        QDVKey = Microsoft.Win32.Registry.ClassesRoot
        Dim QDVFolder As String = Nothing
        Try
            QDVKey = QDVKey.OpenSubKey("QDV7 Estimates\shell\open\command", False)
            Dim QDVCommand As String = CStr(QDVKey.GetValue(""))
            QDVKey.Close()


            For CharPos As Int16 = 1 To QDVCommand.Length - 1
                If QDVCommand(CharPos) = Chr(34) Then Exit For
                QDVFolder += QDVCommand(CharPos)
            Next
            QDVFolder = Path.GetDirectoryName(QDVFolder)
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Reads the default value of the shell open command under HKEY_CLASSES_ROOT and returns the
    ''' folder of the executable it names, or "ERROR" on any exception.
    ''' </summary>
    Public Function SearchForQDV7Folder() As String

        Dim QDVKey As Microsoft.Win32.RegistryKey
        QDVKey = Microsoft.Win32.Registry.ClassesRoot
        Dim QDVFolder As String = Nothing
        Try
            ' OpenSubKey returns Nothing when the key does not exist, so the following GetValue
            ' throws and the Catch returns "ERROR".
            QDVKey = QDVKey.OpenSubKey("QDV7 Estimates\shell\open\command", False)
            Dim QDVCommand As String = CStr(QDVKey.GetValue(""))
            QDVKey.Close()


            ' Starts at index 1 to skip the opening quote and copies characters until the closing
            ' quote. E.g. the command "C:\Apps\prog.exe" "%1" yields C:\Apps\prog.exe, whose
            ' directory C:\Apps is returned.
            For CharPos As Int16 = 1 To QDVCommand.Length - 1
                If QDVCommand(CharPos) = Chr(34) Then Exit For
                QDVFolder += QDVCommand(CharPos)
            Next
            QDVFolder = Path.GetDirectoryName(QDVFolder)
        Catch ex As Exception
            Return "ERROR"
        End Try
        Return QDVFolder

    End Function

End Module
