' Computes a rate from a base rate and a percentage, with no state of its own.
Imports Microsoft.VisualBasic
Imports System


Namespace SES
    Public Class Tools
        Public Shared Function getEscompteTaux(pourcEscompte As Decimal, tauxSansEscompte As Decimal) As Decimal
            Dim tauxAvecEscompte As Decimal = 0
            ' Zero returns the base rate unchanged; otherwise the percentage times the rate goes
            ' through clsMath.f_arrondir with 2, then again after dividing by 100.
            If pourcEscompte = 0 Then
                tauxAvecEscompte = tauxSansEscompte
            Else
                tauxAvecEscompte = clsMath.f_arrondir(clsMath.f_arrondir(tauxSansEscompte * pourcEscompte, 2) / 100, 2)
            End If

            Return tauxAvecEscompte
        End Function
    End Class


End Namespace
