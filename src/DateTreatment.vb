''' <summary>
''' Converts between a calendar Date and a Julian Day number, with an optional whole-hour zone
''' offset applied through the two private helpers. JulianDayFromDateTime moves local time to UT
''' before computing, and DateTimeFromJulianDay computes in UT and only then moves to the zone, so
''' the same iZone on both round-trips up to the dropped fraction of a second.
''' </summary>
Friend Module DateTreatment
#Region "Declaration(s)"

#End Region

#Region "Fonctions Julian"

	''' <summary>
	''' Calcul de la JD à partir d'une date (tps universel par défault)
	''' </summary>
	''' <param name="dDate">Date pour calcul</param>
	''' <param name="iZone">Heure local par rapport à l'UT (+1 ou pour Paris par exemple)</param>
	''' <returns></returns>
	Public Function JulianDayFromDateTime(ByVal dDate As Date, Optional ByVal iZone As Integer = 0) As Double
		Dim annee As Double
		Dim mois As Double
		Dim Jour As Double
		Dim Heure As Double
		Dim Minute As Double
		Dim Seconde As Double
		Dim FLagJulien As Double
		Dim vbF2 As Double
		Dim vbA2 As Double
		Dim vbA As Double
		Dim vbB As Double
		Dim Temp1 As Double

		' Shifting first makes the day fraction below a UT fraction; with iZone 0 the offset would
		' be zero, so the call is skipped.
		If iZone <> 0 Then dDate = CalcUTFromZT(dDate, iZone)

		annee = dDate.Year
		mois = dDate.Month
		Jour = dDate.Day
		Heure = dDate.Hour
		Minute = dDate.Minute
		Seconde = dDate.Second

		Temp1 = Jour + (Heure + Minute / 60 + Seconde / 60 / 60) / 24

		' Only the year picks the calendar: from 1582 on the century correction vbF2 is kept,
		' earlier years multiply it by zero.
		If annee < 1582 Then
			FLagJulien = 0
		Else
			FLagJulien = 1
		End If


		' January and February count as months 13 and 14 of the year before, so the leap day ends
		' the counted year and the 30.6001 month step holds.
		If mois = 1 Or mois = 2 Then
			annee -= 1
			mois = mois + 12
		End If

		vbA2 = CLng(Math.Floor(annee / 100))
		vbF2 = (2 - vbA2 + CLng(Math.Floor(vbA2 / 4))) * FLagJulien ' Ajout de la condition

		If annee < 0 Then
			vbA = CInt(Math.Floor(365.25 * annee - 0.75))
		Else
			vbA = CInt(Math.Floor(365.25 * annee))
		End If

		vbB = CInt(Math.Floor(30.6001 * (mois + 1)))

		' Example 2000-01-01 12:00 UT: vbF2 -13, vbA 730134, vbB 428, Temp1 1.5, total 2451545.0.
		Return vbF2 + vbA + vbB + 1720994.5 + Temp1
	End Function
	Public Function DateTimeFromJulianDay(ByVal fJD As Double, Optional ByVal iZone As Integer = 0) As Date
		Dim annee As Integer
		Dim mois As Integer
		Dim Jour As Integer
		Dim Heure As Integer
		Dim Minute As Integer
		Dim Seconde As Integer
		Dim retDate As Date
		Dim nJD As Integer
		Dim fTemp As Double
		Dim vbB As Integer
		Dim vbC As Integer
		Dim vbE As Integer
		Dim vbA As Integer
		Dim vbF As Integer
		Dim fJour As Double
		Dim fHeure As Double
		Dim fMinute As Double

		' Julian days begin at noon; adding 0.5 makes nJD midnight-based and fTemp the fraction
		' since midnight.
		fJD += 0.5
		nJD = Math.Floor(fJD)
		fTemp = fJD - nJD


		If nJD > 2299160 Then
			vbA = Math.Floor((nJD - 1867216.25) / 36524.25)
			vbB = nJD + 1 + vbA - Math.Floor(vbA / 4)
		Else
			vbA = 0
			vbB = nJD
		End If

		vbC = vbB + 1524
		vbE = Math.Floor(((vbC - 122.1) / 365.25))
		vbA = Math.Floor((365.25 * vbE))
		vbF = Math.Floor(((vbC - vbA) / 30.6001))
		fJour = vbC - vbA + fTemp - CLng(Math.Floor(30.6001 * vbF))
		Jour = Math.Floor(fJour)
		fHeure = (fJour - Jour) * 24
		Heure = Math.Floor(fHeure)
		fMinute = (fHeure - Heure) * 60
		Minute = Math.Floor(fMinute)
		' Each unit is cut with Floor, so fractions of a second are dropped, never rounded up.
		Seconde = Math.Floor((fMinute - Minute) * 60)

		If vbF < 13.5 Then
			mois = vbF - 1
		Else
			mois = vbF - 13
		End If

		If mois > 2.5 Then
			annee = vbE - 4716
		Else
			annee = vbE - 4715
		End If

		' Example 2451545.0: vbA 15, vbB 2451558, vbE 6715, vbF 14, fJour 1.5, giving 2000-01-01
		' 12:00:00.
		retDate = New DateTime(annee, mois, Jour, Heure, Minute, Seconde)
		If iZone <> 0 Then retDate = CalcZTFromUT(retDate, iZone)
		Return retDate
	End Function
	''' <summary>
	''' Both branches subtract iZone hours, e.g. 13:00 at +1 gives 12:00 UT, at -2 gives 15:00.
	''' </summary>
	Private Function CalcUTFromZT(ByVal dDate As Date, ByVal iZone As Integer) As Date
		If iZone >= 0 Then
			Return dDate.Subtract(New TimeSpan(iZone, 0, 0))
		Else
			Return dDate.AddHours(Math.Abs(iZone))
		End If
	End Function
	Private Function CalcZTFromUT(ByVal dDate As Date, ByVal iZone As Integer) As Date
		If iZone >= 0 Then
			Return dDate.AddHours(iZone)
		Else
			Return dDate.Subtract(New TimeSpan(Math.Abs(iZone), 0, 0))
		End If
	End Function


#End Region
End Module
