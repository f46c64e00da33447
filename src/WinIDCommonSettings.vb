''' <summary>
''' Holds the shared settings of the program as read/write properties: source folders, database
''' server, name, authentication mode and login for three targets (Tarif, ElecID, CvcID), web
''' addresses and logins, transfer switches, the SQL timeout, a rebates file and the sub-assembly
''' code length. Most properties wrap a private field; the material (MT) and workforce (WF)
''' correspondence settings and the remote login are auto-properties. Only SqlTimeOut changes a
''' value on read, and only MancodeLenght and the MT/WF originals and remote login start with
''' non-empty defaults; every other string starts as Nothing and every Boolean as False.
''' </summary>
Public Class WinIDCommonSettings
	Private strQDV7Folder, strTarifV6Folder, strElecIDV6Folder As String
	Private strTarifV7Folder, strTarifV7_DB_Server, strTarifV7_DB_Name, strTarifV7_DB_AuthMode, strTarifV7_DB_User, strtarifV7_DB_Pass As String
	Private strElecIDV7Folder, strElecIDV7_DB_Server, strElecIDV7_DB_Name, strElecIDV7_DB_AuthMode, strElecIDV7_DB_User, strElecIDV7_DB_Pass As String
	Private strCvcIDV7Folder, strCvcIDV7_DB_Server, strCvcIDV7_DB_Name, strCvcIDV7_DB_AuthMode, strCvcIDV7_DB_User, strCvcIDV7_DB_Pass As String
	Private strWebAdressForTarif, strWebUserForTarif, strWebPassForTarif As String
	Private strWebAdressForElecID, strUserForElecID, strPassForElecID As String
	''' <summary>
	''' All four switches start False, so nothing is transferred or deleted until a caller turns
	''' them on.
	''' </summary>
	Private booTransferTarifV7, booTransferElecIDV7, booTransferCvcIDV7, booDeleteOldTarif As Boolean
	''' <summary>
	''' Long despite the int prefix; 0 means unset, see SqlTimeOut.
	''' </summary>
	Private intSqlTimeOut As Long
	Private strRebatesFile As String
	''' <summary>
	''' Field initializer gives the default length 3 used until MancodeLenght is set.
	''' </summary>
	Private intManCodeLenght As Short = 3
	''' <summary>
	''' Each MT pair maps an original field set and header to destination ones; the destinations
	''' start as Nothing and ApplyMTCorrespondance starts False.
	''' </summary>
	Public Property OriginalMTSetOfField As String = "MATERIAL"
	Public Property DestinationMTSetOfField As String
	Public Property OriginalMTHeader As String = "MATERIEL"
	Public Property DestinationMTHeader As String
	Public Property ApplyMTCorrespondance As Boolean

	''' <summary>
	''' Same layout as the MT group, for workforce: original values have defaults, destinations and
	''' the apply flag do not.
	''' </summary>
	Public Property OriginalWFSetOfField As String = "WORKFORCE"
	Public Property DestinationWFSetOfField As String
	Public Property OriginalWFHeader As String = "MAIN D'OEUVRE"
	Public Property DestinationWFHeader As String
	Public Property ApplyWFCorrespondance As Boolean

	''' <summary>
	''' Login of the linked server SOURCE_TARIF, read from the settings file; these defaults apply
	''' until it holds others.
	''' </summary>
	Public Property RemoteTarif_DB_User As String = "sa"
	''' <summary>
	''' Paired with RemoteTarif_DB_User and follows the same rule: the default holds until the
	''' settings supply another value.
	''' </summary>
	Public Property RemoteTarif_DB_Pass As String = "<password>"

	Public Property QDV7Folder As String
		Get
			Return strQDV7Folder
		End Get
		Set
			strQDV7Folder = Value
		End Set
	End Property
	Public Property TarifV6Folder As String
		Get
			Return strTarifV6Folder
		End Get
		Set
			strTarifV6Folder = Value
		End Set
	End Property
	Public Property ElecIDV6Folder As String
		Get
			Return strElecIDV6Folder
		End Get
		Set
			strElecIDV6Folder = Value
		End Set
	End Property

	Public Property TarifV7Folder As String
		Get
			Return strTarifV7Folder
		End Get
		Set
			strTarifV7Folder = Value
		End Set
	End Property
	Public Property TarifV7_DB_Server As String
		Get
			Return strTarifV7_DB_Server
		End Get
		Set
			strTarifV7_DB_Server = Value
		End Set
	End Property
	Public Property TarifV7_DB_Name As String
		Get
			Return strTarifV7_DB_Name
		End Get
		Set
			strTarifV7_DB_Name = Value
		End Set
	End Property
	''' <summary>
	''' Kept as free text; this class does not interpret or check the mode.
	''' </summary>
	Public Property TarifV7_DB_AuthMode As String
		Get
			Return strTarifV7_DB_AuthMode
		End Get
		Set
			strTarifV7_DB_AuthMode = Value
		End Set
	End Property
	Public Property TarifV7_DB_User As String
		Get
			Return strTarifV7_DB_User
		End Get
		Set
			strTarifV7_DB_User = Value
		End Set
	End Property
	''' <summary>
	''' VB identifiers ignore case, so strtarifV7_DB_Pass is the field declared with the other Tarif
	''' V7 fields.
	''' </summary>
	Public Property TarifV7_DB_Pass As String
		Get
			Return strtarifV7_DB_Pass
		End Get
		Set
			strtarifV7_DB_Pass = Value
		End Set
	End Property
	Public Property ElecIDV7Folder As String
		Get
			Return strElecIDV7Folder
		End Get
		Set
			strElecIDV7Folder = Value
		End Set
	End Property
	Public Property ElecIDV7_DB_Server As String
		Get
			Return strElecIDV7_DB_Server
		End Get
		Set
			strElecIDV7_DB_Server = Value
		End Set
	End Property
	Public Property ElecIDV7_DB_Name As String
		Get
			Return strElecIDV7_DB_Name
		End Get
		Set
			strElecIDV7_DB_Name = Value
		End Set
	End Property
	Public Property ElecIDV7_DB_AuthMode As String
		Get
			Return strElecIDV7_DB_AuthMode
		End Get
		Set
			strElecIDV7_DB_AuthMode = Value
		End Set
	End Property
	Public Property ElecIDV7_DB_User As String
		Get
			Return strElecIDV7_DB_User
		End Get
		Set
			strElecIDV7_DB_User = Value
		End Set
	End Property
	Public Property ElecIDV7_DB_Pass As String
		Get
			Return strElecIDV7_DB_Pass
		End Get
		Set
			strElecIDV7_DB_Pass = Value
		End Set
	End Property
	Public Property CvcIDV7Folder As String
		Get
			Return strCvcIDV7Folder
		End Get
		Set
			strCvcIDV7Folder = Value
		End Set
	End Property
	Public Property CvcIDV7_DB_Server As String
		Get
			Return strCvcIDV7_DB_Server
		End Get
		Set
			strCvcIDV7_DB_Server = Value
		End Set
	End Property
	Public Property CvcIDV7_DB_Name As String
		Get
			Return strCvcIDV7_DB_Name
		End Get
		Set
			strCvcIDV7_DB_Name = Value
		End Set
	End Property
	Public Property CvcIDV7_DB_AuthMode As String
		Get
			Return strCvcIDV7_DB_AuthMode
		End Get
		Set
			strCvcIDV7_DB_AuthMode = Value
		End Set
	End Property
	Public Property CvcIDV7_DB_User As String
		Get
			Return strCvcIDV7_DB_User
		End Get
		Set
			strCvcIDV7_DB_User = Value
		End Set
	End Property
	Public Property CvcIDV7_DB_Pass As String
		Get
			Return strCvcIDV7_DB_Pass
		End Get
		Set
			strCvcIDV7_DB_Pass = Value
		End Set
	End Property
	''' <summary>
	''' Web settings for Tarif and ElecID are kept apart, so each source can use its own address and
	''' login.
	''' </summary>
	Public Property WebAdressForTarif As String
		Get
			Return strWebAdressForTarif
		End Get
		Set
			strWebAdressForTarif = Value
		End Set
	End Property
	Public Property WebUserForTarif As String
		Get
			Return strWebUserForTarif
		End Get
		Set
			strWebUserForTarif = Value
		End Set
	End Property
	Public Property WebPassForTarif As String
		Get
			Return strWebPassForTarif
		End Get
		Set
			strWebPassForTarif = Value
		End Set
	End Property
	Public Property WebAdressForElecID As String
		Get
			Return strWebAdressForElecID
		End Get
		Set
			strWebAdressForElecID = Value
		End Set
	End Property
	Public Property UserForElecID As String
		Get
			Return strUserForElecID
		End Get
		Set
			strUserForElecID = Value
		End Set
	End Property
	Public Property PassForElecID As String
		Get
			Return strPassForElecID
		End Get
		Set
			strPassForElecID = Value
		End Set
	End Property
	Public Property TransferTarifV7 As Boolean
		Get
			Return booTransferTarifV7
		End Get
		Set
			booTransferTarifV7 = Value
		End Set
	End Property
	Public Property TransferElecIDV7 As Boolean
		Get
			Return booTransferElecIDV7
		End Get
		Set
			booTransferElecIDV7 = Value
		End Set
	End Property
	Public Property TransferCvcIDV7 As Boolean
		Get
			Return booTransferCvcIDV7
		End Get
		Set
			booTransferCvcIDV7 = Value
		End Set
	End Property
	Public Property DeleteOldTarif As Boolean
		Get
			Return booDeleteOldTarif
		End Get
		Set
			booDeleteOldTarif = Value
		End Set
	End Property
	''' <summary>
	''' Reading turns an unset 0 into 30 and stores it, so a 0 assigned earlier reads back as 30
	''' from then on; negative values pass through unchanged.
	''' </summary>
	Public Property SqlTimeOut As Long
		Get
			If intSqlTimeOut = 0 Then
				intSqlTimeOut = 30
			End If
			Return intSqlTimeOut
		End Get
		Set
			intSqlTimeOut = Value
		End Set
	End Property
	Public Property RebatesFile As String
		Get
			Return strRebatesFile
		End Get
		Set
			strRebatesFile = Value
		End Set
	End Property
	''' <summary>
	''' Longuer des codes de sous-ensemble - defaut = 3 
	''' </summary>
	Public Property MancodeLenght As Short
		Get
			Return intManCodeLenght
		End Get
		Set
			intManCodeLenght = Value
		End Set
	End Property
End Class
