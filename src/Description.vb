' Holds one downloadable item's description as plain read/write properties, with no checks in any
' setter. Code, Name, TarifDate, Version and the four size counts are public properties that
' XmlSerializer writes and reads. Tag, CatIcone and Selected carry XmlIgnore, so they exist only
' in memory and come back at their defaults after deserializing.
Imports System.Xml.Serialization
Public Class Description
	''' <summary>
	''' Default kept until Tag is set, also after XML loading, since Tag is never serialized.
	''' </summary>
	Private strTag As String = "NOTHING-NOTHING"
	Private imgCatIcone As System.Drawing.Image
	Private booSelected As Boolean
	Private strCode, strName, strTarifDate, strVersion As String
	Private intTotalSize, intNumberOfChunks, intChunkSize, intLastChunkSize As Integer
	''' <summary>
	''' Left out of XML, so a deserialized instance shows this default tag.
	''' </summary>
	<XmlIgnore()> _
	Public Property Tag() As String
		Get
			Return strTag
		End Get
		Set(ByVal value As String)
			strTag = value
		End Set
	End Property
	<XmlIgnore()> _
	Public Property CatIcone() As System.Drawing.Image
		Get
			Return imgCatIcone
		End Get
		Set(ByVal value As System.Drawing.Image)
			imgCatIcone = value
		End Set
	End Property
	''' <summary>
	''' Selection state for display; not saved, so every loaded instance starts unselected.
	''' </summary>
	<XmlIgnore()> _
	Public Property Selected() As Boolean
		Get
			Return booSelected
		End Get
		Set(ByVal value As Boolean)
			booSelected = value
		End Set
	End Property
	Public Property Code() As String
		Get
			Return strCode
		End Get
		Set(ByVal value As String)
			strCode = value
		End Set
	End Property
	Public Property Name() As String
		Get
			Return strName
		End Get
		Set(ByVal value As String)
			strName = value
		End Set
	End Property
	Public Property TarifDate() As String
		Get
			Return strTarifDate
		End Get
		Set(ByVal value As String)
			strTarifDate = value
		End Set
	End Property
	Public Property Version() As String
		Get
			Return strVersion
		End Get
		Set(ByVal value As String)
			strVersion = value
		End Set
	End Property
	''' <summary>
	''' The four size counts are stored as given; nothing here checks that they agree with one
	''' another.
	''' </summary>
	Public Property TotalSize() As Integer
		Get
			Return intTotalSize
		End Get
		Set(ByVal value As Integer)
			intTotalSize = value
		End Set
	End Property
	Public Property NumberOfChunks() As Integer
		Get
			Return intNumberOfChunks
		End Get
		Set(ByVal value As Integer)
			intNumberOfChunks = value
		End Set
	End Property
	Public Property ChunkSize() As Integer
		Get
			Return intChunkSize
		End Get
		Set(ByVal value As Integer)
			intChunkSize = value
		End Set
	End Property
	Public Property LastChunkSize() As Integer
		Get
			Return intLastChunkSize
		End Get
		Set(ByVal value As Integer)
			intLastChunkSize = value
		End Set
	End Property
End Class
