Public Class clsMath

#Region "Methods"
    ''' <summary>
    ''' Rounds to tmp_nombre_decimal places, from 0 to 7, and any other count uses 8. Exact halves
    ''' go up, whereas Math.Round's default goes to the even digit, so 0.125 at 2 places gives 0.13.
    ''' </summary>
    Public Shared Function f_arrondir(ByVal tmp_chiffre As Decimal, ByVal tmp_nombre_decimal As Integer) As Decimal
        Dim tmp_KeepNumberOnly As Decimal
        Dim tmp_Chiffre_D As Decimal
        Dim tmp_Chiffre_I As Long
        Dim tmp_Decimal As Decimal
        Dim tmp_Decimal_I As Integer

        Select Case tmp_nombre_decimal
            Case 0
                tmp_Chiffre_D = tmp_chiffre
                ' Assigning a Decimal to a Long rounds to the nearest whole number with ties
                ' to even rather than truncating. The leftover digit can therefore be negative,
                ' and only a leftover of +5 or more adds one. Int keeps only its whole digit, so a
                ' leftover of 4.9 stays 4.
                tmp_Chiffre_I = tmp_Chiffre_D 'Pour garder uniquement le chiffre
                tmp_Decimal = (tmp_Chiffre_D - CDec(tmp_Chiffre_I)) * 10
                tmp_Decimal_I = Int(tmp_Decimal) 'Pour garder uniquement le chiffre
                ' With 12.5 the whole part is 12 and the leftover 5, so the result is 13. With
                ' 13.5 the whole part is 14 and the leftover -5, so it stays 14. At 2 places,
                ' 4.3333 scales to 433.33, which gives 433 with leftover 3, so 4.33.
                If tmp_Decimal_I >= 5 Then
                    tmp_KeepNumberOnly = CDec(tmp_Chiffre_I + 1)
                Else
                    tmp_KeepNumberOnly = CDec(tmp_Chiffre_I)
                End If
                Return tmp_KeepNumberOnly
            Case 1
                tmp_chiffre = tmp_chiffre * 10
                tmp_Chiffre_D = tmp_chiffre
                tmp_Chiffre_I = tmp_Chiffre_D 'Pour garder uniquement le chiffre
                tmp_Decimal = (tmp_Chiffre_D - CDec(tmp_Chiffre_I)) * 10
                tmp_Decimal_I = Int(tmp_Decimal) 'Pour garder uniquement le chiffre
                If tmp_Decimal_I >= 5 Then
                    tmp_KeepNumberOnly = (tmp_Chiffre_I + 1) / 10
                Else
                    tmp_KeepNumberOnly = tmp_Chiffre_I / 10
                End If
                Return tmp_KeepNumberOnly
            Case 2
                ' The scaled value must fit in a Long, so at 2 places any input beyond about
                ' ±92,233,720,368,547,758.07 throws OverflowException.
                tmp_chiffre = tmp_chiffre * 100
                tmp_Chiffre_D = tmp_chiffre
                tmp_Chiffre_I = tmp_Chiffre_D 'Pour garder uniquement le chiffre
                tmp_Decimal = (tmp_Chiffre_D - CDec(tmp_Chiffre_I)) * 10
                tmp_Decimal_I = Int(tmp_Decimal) 'Pour garder uniquement le chiffre
                If tmp_Decimal_I >= 5 Then
                    tmp_KeepNumberOnly = (tmp_Chiffre_I + 1) / 100
                Else
                    tmp_KeepNumberOnly = tmp_Chiffre_I / 100
                End If
                Return tmp_KeepNumberOnly
            Case 3
                tmp_chiffre = tmp_chiffre * 1000
                tmp_Chiffre_D = tmp_chiffre
                tmp_Chiffre_I = tmp_Chiffre_D 'Pour garder uniquement le chiffre
                tmp_Decimal = (tmp_Chiffre_D - CDec(tmp_Chiffre_I)) * 10
                tmp_Decimal_I = Int(tmp_Decimal) 'Pour garder uniquement le chiffre
                If tmp_Decimal_I >= 5 Then
                    tmp_KeepNumberOnly = (tmp_Chiffre_I + 1) / 1000
                Else
                    tmp_KeepNumberOnly = tmp_Chiffre_I / 1000
                End If
                Return tmp_KeepNumberOnly
            Case 4
                tmp_chiffre = tmp_chiffre * 10000
                tmp_Chiffre_D = tmp_chiffre
                tmp_Chiffre_I = tmp_Chiffre_D 'Pour garder uniquement le chiffre
                tmp_Decimal = (tmp_Chiffre_D - CDec(tmp_Chiffre_I)) * 10
                tmp_Decimal_I = Int(tmp_Decimal) 'Pour garder uniquement le chiffre
                If tmp_Decimal_I >= 5 Then
                    tmp_KeepNumberOnly = (tmp_Chiffre_I + 1) / 10000
                Else
                    tmp_KeepNumberOnly = tmp_Chiffre_I / 10000
                End If
                Return tmp_KeepNumberOnly
            Case 5
                tmp_chiffre = tmp_chiffre * 100000
                tmp_Chiffre_D = tmp_chiffre
                tmp_Chiffre_I = tmp_Chiffre_D 'Pour garder uniquement le chiffre
                tmp_Decimal = (tmp_Chiffre_D - tmp_Chiffre_I) * 10
                tmp_Decimal_I = Int(tmp_Decimal) 'Pour garder uniquement le chiffre
                If tmp_Decimal_I >= 5 Then
                    tmp_KeepNumberOnly = (tmp_Chiffre_I + 1) / 100000
                Else
                    tmp_KeepNumberOnly = tmp_Chiffre_I / 100000
                End If
                Return tmp_KeepNumberOnly
            Case 6
                tmp_chiffre = tmp_chiffre * 1000000
                tmp_Chiffre_D = tmp_chiffre
                tmp_Chiffre_I = tmp_Chiffre_D 'Pour garder uniquement le chiffre
                tmp_Decimal = (tmp_Chiffre_D - tmp_Chiffre_I) * 10
                tmp_Decimal_I = Int(tmp_Decimal) 'Pour garder uniquement le chiffre
                If tmp_Decimal_I >= 5 Then
                    tmp_KeepNumberOnly = (tmp_Chiffre_I + 1) / 1000000
                Else
                    tmp_KeepNumberOnly = tmp_Chiffre_I / 1000000
                End If
                Return tmp_KeepNumberOnly
            Case 7
                tmp_chiffre = tmp_chiffre * 10000000
                tmp_Chiffre_D = tmp_chiffre
                tmp_Chiffre_I = tmp_Chiffre_D 'Pour garder uniquement le chiffre
                tmp_Decimal = (tmp_Chiffre_D - tmp_Chiffre_I) * 10
                tmp_Decimal_I = Int(tmp_Decimal) 'Pour garder uniquement le chiffre
                If tmp_Decimal_I >= 5 Then
                    tmp_KeepNumberOnly = (tmp_Chiffre_I + 1) / 10000000
                Else
                    tmp_KeepNumberOnly = tmp_Chiffre_I / 10000000
                End If
                Return tmp_KeepNumberOnly
            ' Any other count, including a negative one, uses eight places. The scaled value then
            ' overflows Long above about 92,233,720,368.
            Case Else
                tmp_chiffre = tmp_chiffre * 100000000
                tmp_Chiffre_D = tmp_chiffre
                tmp_Chiffre_I = tmp_Chiffre_D 'Pour garder uniquement le chiffre
                tmp_Decimal = (tmp_Chiffre_D - tmp_Chiffre_I) * 10
                tmp_Decimal_I = Int(tmp_Decimal) 'Pour garder uniquement le chiffre
                If tmp_Decimal_I >= 5 Then
                    tmp_KeepNumberOnly = (tmp_Chiffre_I + 1) / 100000000
                Else
                    tmp_KeepNumberOnly = tmp_Chiffre_I / 100000000
                End If
                Return tmp_KeepNumberOnly
        End Select
    End Function
#End Region

End Class
