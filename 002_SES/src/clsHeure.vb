''' <summary>
''' Rounds clock times and decimal hour counts to quarter hours, and converts between "HH:MM" text,
''' decimal hours and money. The text functions read the hour and minutes from fixed positions,
''' optionally shift the minutes by 15, round them to the nearest quarter and carry into the hour;
''' any exception gives "00:00". The decimal functions snap the fractional part to .00, .25, .50 or
''' .75, and getHour_byMoney and the quarter-hour converters in Convert run their values through
''' getQuartHeure_ToDecimal. Durations come from DateDiff in minutes, divided by 60 and rounded by
''' clsMath.f_arrondir. Every member is Shared and no state is kept between calls.
''' </summary>
Public Class clsHeure
    Public Shared Function getQuartHeure(ByVal hourString As String) As String
        Try
            ' The character at index 2 is skipped and never checked, so "08h30" reads the same as
            ' "08:30". Input shorter than five characters throws here and ends in the "00:00"
            ' fallback.
            Dim Heure_String As String = hourString.Substring(0, 2)
            Dim Minute_String As String = hourString.Substring(3, 2)

            ' These assignments convert the text implicitly, so non-numeric hour or minute text
            ' throws and is caught, giving "00:00".
            Dim Heure As Integer = Heure_String
            Dim Minute As Integer = Minute_String

            Dim new_Minute_String As String
            ' Each band is centred on a quarter, so "08:07" gives "08:00", "08:08" gives "08:15"
            ' and "08:38" gives "08:45".
            Select Case Minute
                Case 0 To 7
                    new_Minute_String = "00"
                Case 8 To 22
                    new_Minute_String = "15"
                Case 23 To 37
                    new_Minute_String = "30"
                Case 38 To 52
                    new_Minute_String = "45"
                ' This carries into the next hour, wraps 24 to midnight and pads it back to two
                ' digits.
                Case 53 To 59
                    new_Minute_String = "00"
                    Heure = (Heure + 1) Mod 24
                    If Heure.ToString().Length = 1 Then
                        Heure_String = "0" & Heure.ToString()
                    Else
                        Heure_String = Heure.ToString()
                    End If
                ' Minutes outside 0 to 59, such as "08:75", give ":00" and keep the hour
                ' unchanged.
                Case Else
                    new_Minute_String = "00"
            End Select

            ' Without a carry, the hour text is returned exactly as it was given, so "25:10" gives
            ' "25:15".
            Dim toReturn As String = Heure_String & ":" & new_Minute_String
            Return toReturn
        Catch ex As Exception
            Dim toReturn As String = "00:00"
            Return toReturn
        End Try
    End Function
    Public Shared Function getQuartHeure_EnleverQuart(ByVal hourString As String) As String
        Try
            Dim Heure_String As String = hourString.Substring(0, 2)
            Dim Minute_String As String = hourString.Substring(3, 2)

            Dim Heure As Integer = Heure_String
            Dim Minute As Integer = Minute_String

            '1. enlever le quart
            Minute -= 15

            Dim new_Minute_String As String = ""
            ' Subtracting 15 first turns this into the nearest quarter to a time 15 minutes
            ' earlier: "08:30" gives 15 and so "08:15", "08:23" gives 8 and so "08:15", and
            ' "08:22" gives 7 and so "08:00".
            Select Case Minute
                ' Only starting minutes 0 to 7 land here, and they borrow from the previous hour,
                ' so "08:05" gives "07:45". Starting minutes 8 to 14 fall to Case Else and keep
                ' the full hour, so "08:10" gives "08:00".
                Case -20 To -8
                    new_Minute_String = "45"
                    Heure -= 1

                    If Heure.ToString().Length = 1 Then
                        Heure_String = "0" & Heure.ToString()
                    Else
                        Heure_String = Heure.ToString()
                    End If
                Case 0 To 7
                    new_Minute_String = "00"
                Case 8 To 22
                    new_Minute_String = "15"
                Case 23 To 37
                    new_Minute_String = "30"
                Case 38 To 52
                    new_Minute_String = "45"
                Case 53 To 60
                    new_Minute_String = "00"
                    Heure -= 1
                    If Heure.ToString().Length = 1 Then
                        Heure_String = "0" & Heure.ToString()
                    Else
                        Heure_String = Heure.ToString()
                    End If
                Case Else
                    new_Minute_String = "00"
            End Select

            '2. Ajustement de l'heure => équivalence 24h00 = 0000
            Select Case Heure
                Case Is > 23
                    Heure_String = "0"
                ' Borrowing from hour 00 gives -1, which wraps to 23, so "00:05" gives "23:45".
                Case Is < 0
                    Heure_String = "23"
            End Select

            Dim toReturn As String = Heure_String & ":" & new_Minute_String
            Return toReturn
        Catch ex As Exception
            Dim toReturn As String = "00:00"
            Return toReturn
        End Try
    End Function
    Public Shared Function getQuartHeure_AjouterQuart(ByVal hourString As String) As String
        Try
            Dim Heure_String As String = hourString.Substring(0, 2)
            Dim Minute_String As String = hourString.Substring(3, 2)

            Dim Heure As Integer = Heure_String
            Dim Minute As Integer = Minute_String

            '1. ajouter le quart
            Minute += 15

            Dim new_Minute_String As String
            ' These are the same nearest-quarter bands applied 15 minutes later, so "08:20"
            ' becomes 35 and gives "08:30".
            Select Case Minute
                Case 0 To 7
                    new_Minute_String = "00"
                Case 8 To 22
                    new_Minute_String = "15"
                Case 23 To 37
                    new_Minute_String = "30"
                Case 38 To 52
                    new_Minute_String = "45"
                ' After adding 15 the minutes run from 15 to 74. From 53 up they carry to the next
                ' hour, so "08:40" gives "09:00" and "08:55" gives "09:15".
                Case 53 To 75
                    ' Values from 68 to 74 are 8 to 14 minutes into the next hour, so they round
                    ' to its quarter past: "08:53" becomes 68 and gives "09:15", while "08:50"
                    ' becomes 65 and gives "09:00".
                    new_Minute_String = If(Minute >= 68, "15", "00")
                    Heure += 1
                    If Heure.ToString().Length = 1 Then
                        Heure_String = "0" & Heure.ToString()
                    Else
                        Heure_String = Heure.ToString()
                    End If
                Case Else
                    new_Minute_String = "00"
            End Select

            '2. Ajustement de l'heure => équivalence 24h00 = 0000
            Select Case Heure
                ' A carry out of hour 23 reaches 24, which is written as "00", so "23:50" gives
                ' "00:00".
                Case Is > 23
                    Heure_String = "00"
                Case Is < 0
                    Heure_String = "23"
            End Select

            Dim toReturn As String = Heure_String & ":" & new_Minute_String
            Return toReturn
        Catch ex As Exception
            Dim toReturn As String = "00:00"
            Return toReturn
        End Try
    End Function

    ''' <summary>
    ''' Snaps the fraction to a quarter but never rounds up into the next hour, because fractions
    ''' from 0.875 also take .75. So 2.9 gives 2.75, 2.2 gives 2.25, and exact quarters such as 2.5
    ''' come back unchanged.
    ''' </summary>
    Public Shared Function getQuartHeure_EnleverQuart_ToDecimal(ByVal hourDecimal As Decimal) As Decimal
        'Voir si c'est un quart d'heure
        If hourDecimal / 0.25 <> Int(hourDecimal / 0.25) Then

            Dim DecimalMinute As Decimal = hourDecimal - Int(hourDecimal)
            Dim DecimalHeure As Integer = CType(Int(hourDecimal), Integer)
            Dim tmp_Decimal As Decimal = DecimalHeure
            Select Case True
                Case DecimalMinute < 0.125
                    tmp_Decimal += 0
                Case DecimalMinute < 0.375
                    tmp_Decimal += 0.25D
                Case DecimalMinute < 0.625
                    tmp_Decimal += 0.5D
                Case DecimalMinute < 0.875
                    tmp_Decimal += 0.75D
                Case DecimalMinute < 1
                    tmp_Decimal += 0.75D
            End Select

            Return tmp_Decimal

        End If
        Return hourDecimal
    End Function
    ''' <summary>
    ''' Rounds to the nearest quarter hour, and a tie goes to the higher quarter. So 2.125 gives
    ''' 2.25, 2.9 gives 3, and exact quarters or whole hours skip the rounding and come back
    ''' unchanged.
    ''' </summary>
    Public Shared Function getQuartHeure_ToDecimal(ByVal hourDecimal As Decimal) As Decimal
        'Voir si c'est un quart d'heure
        If hourDecimal / 0.25 <> Int(hourDecimal / 0.25) Then

            Dim DecimalMinute As Decimal = hourDecimal - Int(hourDecimal)
            Dim DecimalHeure As Integer = CType(Int(hourDecimal), Integer)
            Dim tmp_Decimal As Decimal = DecimalHeure
            Select Case True
                Case DecimalMinute < 0.125
                    tmp_Decimal += 0
                Case DecimalMinute < 0.375
                    tmp_Decimal += 0.25D
                Case DecimalMinute < 0.625
                    tmp_Decimal += 0.5D
                Case DecimalMinute < 0.875
                    tmp_Decimal += 0.75D
                Case DecimalMinute < 1
                    tmp_Decimal += 1
            End Select

            Return tmp_Decimal

        End If
        Return hourDecimal
    End Function
    ''' <summary>
    ''' A zero rate returns 0 before the division can fail. Otherwise the hours are rounded to two
    ''' places and then snapped to a quarter, so 100 at a rate of 30 gives 3.33 and then 3.25.
    ''' </summary>
    Public Shared Function getHour_byMoney(tmp_Montant As Decimal, tmp_Taux_Horaire As Decimal) As Decimal
        'EmEq = MemEq / TauxEq
        If tmp_Taux_Horaire = 0 Then Return 0

        Dim tmp_Heure As Decimal = Math.Round(tmp_Montant / tmp_Taux_Horaire, 2)
        Dim tmp_Heure_Final As Decimal = clsHeure.getQuartHeure_ToDecimal(tmp_Heure)
        Return tmp_Heure_Final
    End Function
    Public Shared Function getMoney_byHour(tmp_Heure As Decimal, tmp_Taux_Horaire As Decimal) As Decimal
        'MemEq = EmEq * TauxEq
        Dim tmp_Mem As Decimal = Math.Round(tmp_Heure * tmp_Taux_Horaire, 2)
        Return tmp_Mem
    End Function
    ''' <summary>
    ''' Returns the hours between two "HH:MM" times on tmp_Date, to two decimals. An end time from
    ''' 00:00 to 04:00 inclusive that comes before the start is read as the next morning, so the
    ''' start moves to the previous day and "22:00" to "02:00" gives 4, while "01:00" to "03:00"
    ''' gives 2.
    ''' </summary>
    Public Shared Function getHour_byDifference(tmp_Heure_1 As String, tmp_Heure_2 As String, tmp_Date As DateTime) As Decimal
        'ex:  tmp_Heure_1 = "08:00"
        '     tmp_Heure_2 = "12:00"
        '     tmp_Date = #2018-01-01#

        Dim tmp_Heure As Decimal = 0
        Dim tmp_Difference As Long
        Dim tmp_Heure_Period As DateTime

        ' 00:00 to 00:00 counts as no hours.
        If tmp_Heure_1 = "00:00" And tmp_Heure_2 = "00:00" Then Return tmp_Heure

        ' These are string comparisons, so they follow time order only for zero-padded "HH:MM"
        ' text. For example, "9:00" sorts after "10:00".
        If tmp_Heure_2 >= "00:00" And tmp_Heure_2 <= "04:00" And tmp_Heure_1 > tmp_Heure_2 Then
            tmp_Heure_Period = CType(tmp_Date.AddDays(-1).Date & " " & tmp_Heure_1, DateTime)
            ' The start is placed on the previous day and the end on tmp_Date. Both dates are
            ' joined to the time as text and parsed back, so the current culture's date format
            ' must read its own output.
            tmp_Difference = DateDiff(DateInterval.Minute, tmp_Heure_Period, CDate(tmp_Date.Date & " " & tmp_Heure_2))
            ' clsMath.f_arrondir rounds halves upward at two places, so 10 minutes is 0.1666… and
            ' gives 0.17.
            tmp_Heure = clsMath.f_arrondir((tmp_Difference / 60), 2)
        Else
            ' Both times are parsed with no date, so they fall on the same day. An end before the
            ' start outside the 00:00–04:00 window gives negative hours: "18:00" to "05:00" gives
            ' -13.
            tmp_Difference = DateDiff(DateInterval.Minute, CDate(tmp_Heure_1), CDate(tmp_Heure_2))
            tmp_Heure = clsMath.f_arrondir((tmp_Difference / 60), 2)
        End If

        Return tmp_Heure

    End Function
    Public Shared Function getHour_byDifference(DateDebut As DateTime, DateFin As DateTime) As Decimal
        Dim tmp_Heure As Decimal = 0
        ' Full date-times are used here, so spans cross midnight or several days directly: 90
        ' minutes gives 1.5. An end before the start gives a negative result.
        Dim tmp_Difference As Long = DateDiff(DateInterval.Minute, DateDebut, DateFin)
        tmp_Heure = clsMath.f_arrondir((tmp_Difference / 60), 2)

        Return tmp_Heure

    End Function

    ''' <summary>
    ''' Converts between time text and decimal hours. The _QuartHeure variants first snap the value
    ''' to a quarter hour.
    ''' </summary>
    Public Class Convert
        ''' <summary>
        ''' TimeSpan.Parse throws on text it cannot read, and this method does not catch it. "02:20"
        ''' gives 2.333… and then 2.33.
        ''' </summary>
        Public Shared Function HourstoDecimal(ByVal hourString As String) As Decimal
            Dim OutPutTotalHours As Decimal = New Decimal
            OutPutTotalHours = 0

            'Décimal avec un point decimal : 2.34
            '5 = 5 heures
            OutPutTotalHours = clsMath.f_arrondir(TimeSpan.Parse(hourString).TotalHours, 2)

            Return OutPutTotalHours
        End Function
        ''' <summary>
        ''' The text first goes through getQuartHeure, so "02:20" becomes "02:15" and gives 2.25.
        ''' Text that getQuartHeure rejects, such as "1:30", becomes "00:00" and gives 0 instead of
        ''' throwing.
        ''' </summary>
        Public Shared Function HourstoDecimal_QuartHeure(ByVal hourString As String) As Decimal
            Dim OutPutTotalHours As Decimal = New Decimal
            OutPutTotalHours = 0

            'Décimal avec un point decimal : 2.34
            '5 = 5 heures
            hourString = clsHeure.getQuartHeure(hourString)
            OutPutTotalHours = clsMath.f_arrondir(TimeSpan.Parse(hourString).TotalHours, 2)

            Return OutPutTotalHours
        End Function

        Public Shared Function DecimalToHours(ByVal hourDecimal As Decimal) As String

            Dim hours As Integer = 0
            Dim minutes As Integer = 0

            ' Int floors the value, and the whole-hour part is taken from it.
            hours = Int(hourDecimal)

            ' Dividing by 100, rounding to two places and multiplying by 100 works out to the
            ' fraction times 60, rounded to whole minutes. For 2.33, 0.33 / 100 × 60 = 0.198
            ' rounds to 0.20, which gives 20 minutes and so "02:20".
            minutes = CType(Math.Round(((((hourDecimal - Int(hourDecimal)) / 100) * 60)), 2) * 100, Integer)

            Dim outputs As New System.TimeSpan(hours, minutes, 0)

            ' The "hh" format prints only the hours part of the TimeSpan, and whole days are
            ' dropped, so 25.5 gives "01:30".
            Return outputs.ToString("hh\:mm")
        End Function
        ''' <summary>
        ''' The value is snapped to a quarter hour first, so 2.33 becomes 2.25 and gives "02:15".
        ''' </summary>
        Public Shared Function DecimalToHours_QuartHeure(ByVal hourDecimal As Decimal) As String

            Dim hours As Integer = 0
            Dim minutes As Integer = 0

            hourDecimal = clsHeure.getQuartHeure_ToDecimal(hourDecimal)

            hours = Int(hourDecimal)

            minutes = CType(Math.Round(((((hourDecimal - Int(hourDecimal)) / 100) * 60)), 2) * 100, Integer)

            Dim outputs As New System.TimeSpan(hours, minutes, 0)

            Return outputs.ToString("hh\:mm")
        End Function
        ''' <summary>
        ''' This matches DecimalToHours_QuartHeure but prints the hour without a leading zero, so
        ''' 2.33 gives "2:15". Days are still dropped, so 25.5 gives "1:30".
        ''' </summary>
        Public Shared Function DecimalToHours_QuartHeure_ABG(ByVal hourDecimal As Decimal) As String

            Dim hours As Integer = 0
            Dim minutes As Integer = 0

            hourDecimal = clsHeure.getQuartHeure_ToDecimal(hourDecimal)

            hours = Int(hourDecimal)

            minutes = CType(Math.Round(((((hourDecimal - Int(hourDecimal)) / 100) * 60)), 2) * 100, Integer)

            Dim outputs As New System.TimeSpan(hours, minutes, 0)

            Return outputs.ToString("h\:mm")
        End Function
    End Class
End Class
