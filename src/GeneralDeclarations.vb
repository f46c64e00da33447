Imports System.Data.SqlClient
Imports System.IO
Imports System.Data.SQLite
Imports System.Xml

''' <summary>
''' Shared catalogue lists, one per purpose; as module-level New lists they start empty and are
''' never Nothing.
''' </summary>
Module GeneralDeclarations

#Region "Definition de la Base QDV7"
    Public WebCatalogList As New List(Of Description)
    Public LocCatalogList As New List(Of Description)
    Public ResCatalogList As New List(Of Description)
    Public TodeleteCatalogList As New List(Of Description)
    Public RemoteInstance As String = Nothing   ' Instance Name where Source Tables are located
    ''' <summary>
    ''' Set by main to a fixed name, which main then wraps into the bracketed CompleteRemoteDBName.
    ''' </summary>
    Public RemoteDbName As String = Nothing  ' Remote Db Name for SOURCE TABLES
    Public QDV7Version As String
    Public ResultFromFunction As String
    Public DateOfRebates As Double
    Public VersionOfRebates As Long
    Public CompleteRemoteDBName As String
    ''' <summary>
    ''' Created without a connection string: main fills ConnectionString from the deserialized
    ''' settings, so it must not be opened before that step. The command and readers below work
    ''' through this connection.
    ''' </summary>
    Public cnxTarifV7 As New SqlConnection
    Public SqlcmdForTarifV7 As New SqlCommand("", cnxTarifV7)
    Public SqlReaderForTarifIDSource As SqlClient.SqlDataReader
    Public SqlReaderForTarifV7 As SqlClient.SqlDataReader


    ''' <summary>
    ''' SQLite counterparts of the shared connection, command and reader; the command is bound to
    ''' SqliteCnx at creation and has no text until a caller sets it.
    ''' </summary>
    Friend SqliteCnx As New SQLiteConnection
    Friend sqliteCmd As New SQLiteCommand("", SqliteCnx)
    Friend SqliteReader As SQLiteDataReader

    ''' <summary>
    ''' Main configures this connection only when IniElements.TransferElecIDV7 is true; otherwise
    ''' its ConnectionString stays empty.
    ''' </summary>
    Public cnxElecIDV7 As New SqlConnection
    Public SqlcmdForElecIDV7 As New SqlCommand("", cnxElecIDV7)
    Public SqlReaderForElecIDV7 As SqlClient.SqlDataReader

#End Region

    Friend LicenceString As String = Nothing 'Object used for the encrypted Licence String
    Friend MyLicence As String = Nothing

    Friend IniElements As New WinIDCommonSettings
    ''' <summary>
    ''' These paths are built by concatenation when the module is initialised, in declaration order,
    ''' so each one can use the fields declared above it.
    ''' </summary>
    Friend AppFolder As String = Application.StartupPath.ToString
    Friend AppDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Friend CurrentProduct As String = Nothing
    Friend CurrentEquivTable As String = Nothing
    Friend AppDataFolderForQDV6 As String = AppDataFolder & "\quick devis"
    Friend QDV6Settings As String = AppDataFolderForQDV6 & "\QDWINV6.ini"
    Friend AppDataFolderForQDV7 As String = AppDataFolder & "\QDV"
    Friend QDV7Settings As String = AppDataFolderForQDV7 & "\QDVSettings.xml"

    Public OldAppDataFolderForWinID As String = AppDataFolder & "\WinIDV4\"
    ''' <summary>
    ''' The trailing backslash matters: TempFolder and the file names used in main are appended
    ''' directly, e.g. AppDataFolderForWinID &amp; "WinIDini.xml".
    ''' </summary>
    Public AppDataFolderForWinID As String = AppDataFolder & "\WinIDV5\"
    Friend TempFolder As String = AppDataFolderForWinID & "Temp\"

    Friend WebAdressForControl As String = ""
    ''' <summary>
    ''' Two line breaks, used to separate paragraphs inside message box texts.
    ''' </summary>
    Friend dblcrlf As String = vbCrLf & vbCrLf
    Friend SupportMessage As String = dblcrlf & "Veuillez contacter le support technique :" & vbCrLf & "Tél. : +33-(0)1.23.45.67.89" & vbCrLf & "Email : support@pricing.example"
    Friend QDV7Installed As Boolean = True
    Friend QDV6Installed As Boolean = True


    Friend cntEquivAdded As Int16 = 0
    Friend NeedToRefresh As Boolean = False
    Friend ListOfFiles As New List(Of IO.FileInfo)
    Friend ExtensionsToDelete As New List(Of String)
    Public GenSqlCmd As SqlClient.SqlCommand
    Public GenSqlReader As SqlClient.SqlDataReader
    Friend ResultFromDownload As String
    Friend ResultFromDecode As String
    Public cntBaseToLoad As Int16
    ''' <summary>
    ''' Defaults to the startup folder; main replaces it with GetQdvInstallFolder before the main
    ''' form opens, and MyResolveEventHandler loads assemblies from it.
    ''' </summary>
    Friend PathWereQDVIsInstalled As String = Application.StartupPath
End Module
