' Lists the price databases available on a SQL Server source and sends the download button to the
' routine for the current product. FillCatListForSql uses the form's shared command, reader and
' connection fields, opening and closing the connection within one call. It returns "OK" or the
' error text instead of throwing.
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.Data
Imports System.Data.SQLite
Imports System.Security.Cryptography
Imports System.ComponentModel
Imports Telerik.WinControls

Partial Public Class FrmMain
    Inherits Telerik.WinControls.UI.RadRibbonForm

#Region "BOUTONS ENTETE"

#Region "IDV7"

#Region "Recherche"

    ''' <summary>
    ''' Clears both the grid rows and the passed list before filling, so a failed call can leave the
    ''' list partly filled.
    ''' </summary>
    Public Function FillCatListForSql(database As String, ListToFill As List(Of Description)) As String
        GridView.Rows.Clear()
        ListToFill.Clear()
        Dim MyDescription As Description
        ' Doubling "]" stops a database name that contains "]" from closing the bracketed
        ' identifier early; a name given already bracketed (the linked server's) stays as it is.
        Dim safeDatabase As String = If(database.StartsWith("["), database, "[" & Replace(database, "]", "]]") & "]")
        SqlcmdForTarifV7.CommandText = "SELECT" _
            & " p.name as code" _
            & ", r.ManufacturerName AS name" _
            & ", r.Date as TarifDate" _
            & ", r.Version as TarifVersion" _
            & " FROM " + safeDatabase + ".dbo.QDVPublishedDatabases AS p" _
            & " INNER JOIN " + safeDatabase + ".dbo.Rebates_Header AS r" _
            & " ON p.name = r.ManufacturerCode"
        Try
            cnxTarifV7.Open()
            SqlReaderForTarifV7 = SqlcmdForTarifV7.ExecuteReader
            Do While SqlReaderForTarifV7.Read()
                MyDescription = New Description
                MyDescription.CatIcone = My.Resources.NothingBase
                MyDescription.CatIcone.Tag = "NOTHING"
                MyDescription.Selected = False
                MyDescription.Code = SqlReaderForTarifV7("Code")
                MyDescription.Name = SqlReaderForTarifV7("Name")
                ' Adding 2415018.5 moves the stored day count onto the Julian Day scale that
                ' DateTimeFromJulianDay takes, so a stored 0 is passed as 2415018.5.
                MyDescription.TarifDate = DateTreatment.DateTimeFromJulianDay(SqlReaderForTarifV7("TarifDate") + 2415018.5, 0)
                ' TarifDate is overwritten with its own value formatted as an eight-digit yyyyMMdd
                ' string.
                MyDescription.TarifDate = CDate(MyDescription.TarifDate).ToString("yyyyMMdd")
                MyDescription.Version = SqlReaderForTarifV7("TarifVersion")
                ListToFill.Add(MyDescription)
            Loop
        Catch ex As Exception
            ' The Finally block still runs after this Return, so the reader and connection are
            ' closed on failure as well.
            Return ex.Message
        Finally
            If SqlReaderForTarifV7 IsNot Nothing Then SqlReaderForTarifV7.Close()
            cnxTarifV7.Close()
        End Try
        Return "OK"
    End Function

#End Region

    ''' <summary>
    ''' Any CurrentProduct value other than the three listed makes the button do nothing.
    ''' </summary>
    Private Sub btnDownload_Click(sender As Object, e As EventArgs) Handles btnDownload.Click
        Select Case CurrentProduct
            Case "TARIFIDV7"
                DownloadTarifIDV7()
            Case "TARIFIDV7SQL"
                DownloadTarifIDV7SQL()
            Case "ELECIDV7"
                DownloadELECIDV7()
        End Select
    End Sub

#End Region

#End Region

End Class
