' Règles sur lesquelles reposent les pages : heures, arrondis, jours ouvrables, escompte.
Public Class RulesTests

    <Fact>
    Public Sub QuartHeure_SnapsToNearestQuarterAndWrapsAroundMidnight()
        Assert.Equal("08:45", clsHeure.getQuartHeure("08:52"))
        Assert.Equal("09:00", clsHeure.getQuartHeure("08:53"))
        Assert.Equal("00:00", clsHeure.getQuartHeure("9:30"))
        Assert.Equal("00:00", clsHeure.getQuartHeure("23:53"))
        Assert.Equal("23:45", clsHeure.getQuartHeure_EnleverQuart("00:05"))
        Assert.Equal("08:00", clsHeure.getQuartHeure_EnleverQuart("08:10"))
        Assert.Equal("00:00", clsHeure.getQuartHeure_AjouterQuart("23:50"))
        Assert.Equal("09:15", clsHeure.getQuartHeure_AjouterQuart("08:55"))
        Assert.Equal(3D, clsHeure.getQuartHeure_ToDecimal(2.9D))
        Assert.Equal(2.75D, clsHeure.getQuartHeure_EnleverQuart_ToDecimal(2.9D))
        Assert.Equal(2.25D, clsHeure.getQuartHeure_ToDecimal(2.125D))
    End Sub

    <Fact>
    Public Sub HourByDifference_CrossesMidnightOnlyWhenTheEndIsEarlier()
        Assert.Equal(4D, clsHeure.getHour_byDifference("22:00", "02:00", #3/10/2026#))
        Assert.Equal(2D, clsHeure.getHour_byDifference("01:00", "03:00", #3/10/2026#))
    End Sub

    <Fact>
    Public Sub Arrondir_RoundsHalfUp()
        Assert.Equal(0.13D, clsMath.f_arrondir(0.125D, 2))
        Assert.Equal(3D, clsMath.f_arrondir(2.5D, 0))
        Assert.Equal(14D, clsMath.f_arrondir(13.5D, 0))
        Assert.Equal(4.33D, clsMath.f_arrondir(4.3333D, 2))
        Assert.Equal(12D, clsMath.f_arrondir(12.49D, 0))
    End Sub

    <Fact>
    Public Sub JoursOuvrables_SkipWeekendsAndHolidays()
        ' 2026-04-03 est un vendredi ; le lundi de Pâques (6 avril) est férié.
        Assert.Equal(#4/7/2026#, clsDate.setNombreJourOuvrablesAddJour(#4/3/2026#, 1))
        Assert.Equal(4, clsDate.getNombreJourOuvrables(#4/3/2026#, #4/10/2026#))
        ' Noël tombe un vendredi en 2026.
        Assert.Equal(#12/28/2026#, clsDate.setNombreJourOuvrablesAddJour(#12/24/2026#, 1))
        ' La fête du Travail (7 septembre 2026) est fériée, le premier lundi de février ne l'est pas.
        Assert.Equal(#9/8/2026#, clsDate.setNombreJourOuvrablesAddJour(#9/4/2026#, 1))
        Assert.Equal(#2/2/2026#, clsDate.setNombreJourOuvrablesAddJour(#1/30/2026#, 1))
        ' Le 1er janvier 2027 tombe dans la semaine 53 de 2026 : le 4 est dans la 2e semaine du mois.
        Assert.Equal(2, clsDate.getWeekNumberOfMonth(#1/4/2027#, Globalization.CultureInfo.InvariantCulture))
    End Sub

    <Fact>
    Public Sub EscompteTaux_RoundsEachStep()
        Assert.Equal(120D, SES.Tools.getEscompteTaux(0D, 120D))
        Assert.Equal(108D, SES.Tools.getEscompteTaux(90D, 120D))
        Assert.Equal(87.49D, SES.Tools.getEscompteTaux(87.5D, 99.99D))
    End Sub

End Class
