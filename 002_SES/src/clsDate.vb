Imports System.Globalization
Public Class clsDate

	Public Shared Function getNombreJourOuvrables(ByVal dateDebut As Date, ByVal DateFin As Date) As Integer
        Dim ajout_jour As Integer = 0
        Dim VRAI_date As Date = dateDebut
        Dim NBR_JOURS As Integer = 0

        Do While VRAI_date <= DateFin
            If isFerier(VRAI_date) Or Weekday(VRAI_date, vbMonday) > 5 Then
                ajout_jour = ajout_jour + 1
            End If
            VRAI_date = DateAdd(DateInterval.Day, 1, VRAI_date)
        Loop

        dateDebut = DateAdd(DateInterval.Day, ajout_jour, dateDebut)

        NBR_JOURS = DateDiff(DateInterval.Day, dateDebut, DateFin) ' nbr jour de la deadline

        Return NBR_JOURS
    End Function

	Public Shared Function setNombreJourOuvrablesAddJour(ByVal dateDebut As Date, ByVal nbrJours As Integer) As Date
        Dim theDate As Date = dateDebut
        Dim ajout_jour As Integer = 0
        Dim total_jour As Integer = 0
        Dim theCalculatedDate As Date

        While (ajout_jour < nbrJours)
            theDate = DateAdd(DateInterval.Day, 1, theDate)
            If isFerier(theDate) Or Weekday(theDate, vbMonday) > 5 Then
                total_jour = total_jour + 1
            Else
                total_jour = total_jour + 1
                ajout_jour = ajout_jour + 1
            End If
        End While
        theCalculatedDate = dateDebut.AddDays(total_jour)

        Return theCalculatedDate
    End Function

    'Ancienne facon de fair,en cas ou il aurait un bug, donc ne pas le supprimer.
    Public Shared Function getNombreJourOuvrables_OLD(ByVal Date_Debut As Date, ByVal Date_Fin As Date) As Integer
        Dim nbrJour As Integer = 0
        Do While Date_Debut <= Date_Fin
            If Date_Debut.DayOfWeek = DayOfWeek.Saturday Or Date_Debut.DayOfWeek = DayOfWeek.Sunday Then
            ElseIf isFerier(Date_Debut) Then
            Else
                If Date_Debut <> Now.Date Then
                    nbrJour = nbrJour + 1
                End If

            End If
            Date_Debut = Date_Debut.AddDays(1)
        Loop
        Return nbrJour
    End Function

    Private Shared Function isFerier(ByVal theDate As Date) As Boolean
        Dim verifFerier As Boolean = False
        Dim ferier_date(7) As Date
        Dim theYear As Integer = Year(theDate)

        ferier_date(0) = DateSerial(theYear, 1, 1)
        ferier_date(1) = getLundiPaques(theYear)
        ferier_date(2) = getFeteReine(theYear)
        ferier_date(3) = getFetePremierJourOuvrable(DateSerial(theYear, 6, 24))
        ferier_date(4) = getFetePremierJourOuvrable(DateSerial(theYear, 7, 1))
        ferier_date(5) = getLundi(theYear, 9, 1)
        ferier_date(6) = getLundi(theYear, 10, 2)
        ferier_date(7) = DateSerial(theYear, 12, 25)

        For index As Integer = 0 To 7
            If theDate = ferier_date(index) Then
                verifFerier = True
                Exit For
            End If
        Next
        Return verifFerier
    End Function

    Private Shared Function getLundiPaques(ByVal Iyear As Integer) As Date

        Dim Anumber(6) As Long

        Anumber(1) = Iyear Mod 19
        Anumber(2) = Iyear Mod 4
        Anumber(3) = Iyear Mod 7
        Anumber(4) = (19 * Anumber(1) + 24) Mod 30

        Anumber(5) = (2 * Anumber(2) + 4 * Anumber(3) + 6 * Anumber(4) + 5) Mod 7
        Anumber(6) = 22 + Anumber(4) + Anumber(5)

        Dim lDay As Long
        Dim lMonth As Long

        If Anumber(6) > 31 Then
            lDay = Anumber(6) - 31
            lMonth = 4
        Else
            lDay = Anumber(6)
            lMonth = 3
        End If

        Dim ofDate As Date = New DateTime(Iyear, lMonth, lDay)
        Return DateAdd("d", 1, ofDate)
    End Function

    Private Shared Function getLundi(ByVal year As Integer, ByVal month As Integer, ByVal weekNumber As Integer) As Date
        Dim dateObject As Date = New Date(year, month, 1).AddDays(-1)
        Dim weekCount As Integer = 0
        Do
            dateObject = dateObject.AddDays(1)
            If dateObject.DayOfWeek = DayOfWeek.Monday Then
                weekCount += 1
            End If
        Loop While weekCount <> weekNumber

        Return dateObject
    End Function

    Private Shared Function getFeteReine(ByVal year As Integer) As Date
        Dim dateObject As Date = New Date(year, 5, 25)
        Do
            dateObject = dateObject.AddDays(-1)
        Loop Until dateObject.DayOfWeek = DayOfWeek.Monday
        Return dateObject
    End Function

    Private Shared Function getFetePremierJourOuvrable(ByVal vDate As Date) As Date
        Do Until vDate.DayOfWeek = DayOfWeek.Monday Or vDate.DayOfWeek = DayOfWeek.Tuesday _
        Or vDate.DayOfWeek = DayOfWeek.Wednesday Or vDate.DayOfWeek = DayOfWeek.Thursday _
        Or vDate.DayOfWeek = DayOfWeek.Friday

            vDate = vDate.AddDays(1)
        Loop

        Return vDate
    End Function

	''' <summary>
	''' Récupères le numéro de la semaine par rapport à la date donnée et la culture.
	''' </summary>
	''' <param name="dateValue">La date dont la semaine est recherchée dans le mois.</param>
	''' <returns>Le numéro de la semaine.</returns>
	''' <remarks></remarks>
	Public Shared Function getWeekNumber(ByVal dateValue As Date) As Integer
		Return getWeekNumber(dateValue, CultureInfo.CurrentCulture)
	End Function

	''' <summary>
	''' Récupères le numéro de la semaine par rapport à la date donnée et la culture.
	''' </summary>
	''' <param name="dateValue">La date dont la semaine est recherchée dans le mois.</param>
	''' <param name="culture">La culture à utiliser pour la récupération de l'index de la semaine.</param>
	''' <returns>Le numéro de la semaine.</returns>
	''' <remarks></remarks>
	Public Shared Function getWeekNumber(ByVal dateValue As Date, ByVal culture As CultureInfo) As Integer
		Return culture.Calendar.GetWeekOfYear(dateValue, CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)
	End Function

	''' <summary>
	''' Récupères le numéro de la semaine du mois par rapport à la date donnée et la culture.
	''' </summary>
	''' <param name="dateValue">La date dont la semaine est recherchée dans le mois.</param>
	''' <returns>Le numéro de la semaine du mois.</returns>
	''' <remarks></remarks>
	Public Shared Function getWeekNumberOfMonth(ByVal dateValue As Date) As Integer
		Return getWeekNumberOfMonth(dateValue, CultureInfo.CurrentCulture)
	End Function

	''' <summary>
	''' Récupères le numéro de la semaine du mois par rapport à la date donnée et la culture.
	''' </summary>
	''' <param name="dateValue">La date dont la semaine est recherchée dans le mois.</param>
	''' <param name="culture">La culture à utiliser pour la récupération de l'index de la semaine.</param>
	''' <returns>Le numéro de la semaine du mois.</returns>
	''' <remarks></remarks>
	Public Shared Function getWeekNumberOfMonth(ByVal dateValue As Date, ByVal culture As CultureInfo) As Integer
		Dim weekCount As Integer = getWeekNumber(dateValue, culture)
		Dim minMonthDate As New Date(dateValue.Year, dateValue.Month, 1)
		' Le 1er janvier peut tomber dans la semaine 52 ou 53 de l'année précédente : le mois
		' commence alors à la semaine 0.
		Dim minMonthWeek As Integer = getWeekNumber(minMonthDate, culture)
		If minMonthWeek > weekCount Then minMonthWeek = 0
		Return weekCount - minMonthWeek + 1
	End Function

	''' <summary>
	''' Cette fonction permet de vais la date de debut du mois donner
	''' </summary>
	''' <param name="dateValue">La date dont le mois est recherché.</param>
	''' <returns>La date du début du mois.</returns>
	''' <remarks></remarks>
	Public Shared Function getDateDebutDuMois(dateValue As Date) As Date
		If dateValue <> Nothing Then
			Dim minMonthDate As New Date(dateValue.Year, dateValue.Month, 1)
			Return minMonthDate
		End If
		Return dateValue
	End Function

	''' <summary>
	''' Cette fonction permet de vais la date de fin du mois donner
	''' </summary>
	''' <param name="dateValue">La date dont le mois est recherché.</param>
	''' <returns>La date de fin du mois.</returns>
	''' <remarks></remarks>
	Public Shared Function getDateFinDuMois(dateValue As Date) As Date
		If dateValue <> Nothing Then
			Dim minMonthDate As New Date(dateValue.Year, dateValue.Month, 1)
			Dim maxMonthDate As Date = minMonthDate
			Return maxMonthDate.AddMonths(1).AddDays(-1)
		End If
		Return dateValue
	End Function

	Public Shared Function getJourEstimerFin(nbrJour_technique As Integer, ceduleDate As Date) As String
		Dim jour_estimer_string As String = ""
		Dim jour_estimer As Date
		Dim diff_jour As Long
		jour_estimer = ceduleDate.AddDays(-nbrJour_technique)
		diff_jour = DateDiff(DateInterval.Day, Now(), jour_estimer)
		jour_estimer_string = diff_jour.ToString
		Return jour_estimer_string
	End Function

	Public Shared Function getJourEstimerFinInt(nbrJour_technique As Integer, ceduleDate As Date) As Integer
		Dim Int_jour_estimer As Integer = 0
		Dim jour_estimer As Date
		Dim diff_jour As Long
		jour_estimer = ceduleDate.AddDays(-nbrJour_technique)
		diff_jour = DateDiff(DateInterval.Day, Now(), jour_estimer)
		Int_jour_estimer = diff_jour
		Return Int_jour_estimer
	End Function

	Public Shared Function Date_GetFirstDayOfMonth(ByVal dtDate As DateTime) As DateTime
		Dim dtFrom As DateTime
		dtFrom = dtDate
		dtFrom = dtFrom.AddDays(-(dtFrom.Day - 1))
		Return dtFrom
	End Function

	Public Shared Function Date_GetLastDayOfMonth(ByVal dtDate As DateTime) As DateTime
		Dim dtTemp As DateTime
		dtTemp = New DateTime(dtDate.Year, dtDate.Month, 1)
		dtTemp = dtTemp.AddMonths(1)
		dtTemp = dtTemp.AddDays(-(dtTemp.Day))
		Return dtTemp
	End Function

	Public Shared Function Date_IsWeekEnd(ByVal dtDate As DateTime) As Boolean
		If dtDate.DayOfWeek = DayOfWeek.Saturday Or dtDate.DayOfWeek = DayOfWeek.Sunday Then
			Return True
		End If
		Return False
	End Function

	Public Shared Function Date_From_SQLServer_Date_Heure() As Date
		Dim DS As New DataSet
		strSQL = "select getDate() as DateTime"
		c_clsSQL.Fill_RO(strSQL, DS, "Table_Date")
		Return (DS.Tables("Table_Date").Rows(0).Item("DateTime"))
	End Function

	Public Shared Function Date_From_SQLServer_Heure() As String
		Dim DS As New DataSet
		strSQL = "select getDate() as DateTime"
		c_clsSQL.Fill_RO(strSQL, DS, "Table_Date")
		Dim strHeure As String = ""
		strHeure = CDate(DS.Tables("Table_Date").Rows(0).Item("DateTime")).ToString("HH:mm")

		Return strHeure
	End Function

End Class
