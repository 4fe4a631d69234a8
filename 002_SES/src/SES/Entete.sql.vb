' Reads and writes header records (Entete) keyed by an integer id. loadData joins a header with
' its project in the project view to fill an objEntete. saveData inserts or updates depending on
' whether the object's ID is 0. getPourcEscompte reads a single column. Each method fully rewrites
' strSQL before use and passes values as parameters. Failures are logged and turned into Nothing,
' 0 or an error string instead of being thrown, so callers must check return values.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

Namespace SES
''' <summary>
''' Every member is Shared and the class keeps no state of its own, so callers use it without
''' creating an instance.
''' </summary>
Public Class sqlEntete

    ''' <summary>
    ''' Chargement d'une entete
    ''' </summary>
    ''' <param name="id"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function loadData(id As Integer) As SES.objEntete

        ' Declared outside Try so that the Finally block can dispose whichever of the two was
        ' created before a failure.
        Dim rw As IDataReader = Nothing
        Dim cmd As SqlCommand = Nothing

        ' Created before the id check. For id 0 this instance is simply dropped, and when no row
        ' matches it is replaced by Nothing further down.
        Dim oEntete As SES.objEntete = New SES.objEntete

        ' Id 0 means no record, since saveData uses 0 for a header never saved. No query runs, and
        ' the caller gets Nothing, the same result as for a missing row or a failure.
        If id = 0 Then Return Nothing

        Try

            strSQL = "SELECT "
            strSQL &= "EN.id, "
            strSQL &= "EN.ref_proj_id, "
            strSQL &= "P.proj_no, "
            strSQL &= "P.proj_titre, "
            strSQL &= "P.empNomCP, "
            strSQL &= "P.clientNom, "
            strSQL &= "EN.clientContact, "
            strSQL &= "EN.code, "
            strSQL &= "EN.titre, "
            strSQL &= "EN.ref_emp_no, "
            strSQL &= "EN.ref_Bureau_id, "
            strSQL &= "EN.ref_Projet_Etape_id, "
            strSQL &= "EN.ref_Statut_id, "
            strSQL &= "EN.ref_Sorte_Item_id, "
            strSQL &= "EN.ref_taux_id, "
            strSQL &= "EN.ref_Langue_id, "
            strSQL &= "EN.dateProposition, "
            strSQL &= "EN.CreatedDate, "
            strSQL &= "EN.CreatedBy, "
            strSQL &= "EN.description, "
            strSQL &= "EN.pourcEscompte, "
            strSQL &= "EN.pourcImprevue, "
            strSQL &= "EN.pourcMajorationDepense, "
            strSQL &= "EN.pourcMajorationSousTraitant "
            strSQL &= "FROM SES.Entete AS EN "
            ' The inner join drops headers whose ref_proj_id has no match in the project view, so
            ' such a header loads as Nothing even though its own row exists.
            strSQL &= "INNER JOIN dbDalrimex.vuProjet AS P ON P.proj_id=EN.ref_proj_id "
            strSQL &= "WHERE EN.id=@id "


            cmd = New SqlCommand(strSQL, clsGCN_SES.GCN_ObtenirConnexion)
            ' AddWithValue infers the SQL type from the Integer argument, and the id never becomes
            ' part of the statement text.
            cmd.Parameters.AddWithValue("@id", id)

            ' SingleRow asks the provider for at most one row; only the first Read is used in any
            ' case.
            rw = cmd.ExecuteReader(CommandBehavior.SingleRow)
            If rw.Read Then
                ' Fields assigned straight from the reader are converted to the property type. A
                ' NULL in such a column arrives as DBNull, fails that conversion and sends control
                ' to the Catch, so the whole load returns Nothing.
                oEntete.ID = rw("id")
                oEntete.ProjID = rw("ref_proj_id")
                ' Text columns go through ToString, which turns a NULL (DBNull) into an empty
                ' string instead of failing.
                oEntete.ProjNo = rw("proj_no").ToString
                oEntete.ProjTitre = rw("proj_titre").ToString
                oEntete.ProjChargerProjet = rw("empNomCP").ToString
                oEntete.ClientNom = rw("clientNom").ToString
                oEntete.ClientContact = rw("clientContact").ToString
                oEntete.Code = rw("code").ToString
                oEntete.Titre = rw("titre").ToString
                oEntete.Description = rw("description").ToString
                oEntete.EmpNo = rw("ref_emp_no").ToString
                oEntete.BureauID = rw("ref_Bureau_id")
                oEntete.EtapeID = rw("ref_Projet_Etape_id")
                oEntete.StatutID = rw("ref_Statut_id")
                oEntete.SorteItemID = rw("ref_Sorte_Item_id")
                oEntete.TauxID = rw("ref_taux_id")
                oEntete.LangueID = rw("ref_Langue_id")
                oEntete.PourcEscompte = rw("pourcEscompte")
                oEntete.PourcImprevue = rw("pourcImprevue")
                oEntete.PourcMajDepense = rw("pourcMajorationDepense")
                oEntete.PourcMajSousTraitant = rw("pourcMajorationSousTraitant")
                oEntete.DateProposition = rw("dateProposition")
                oEntete.CreationDate = rw("CreatedDate")
                oEntete.CreationPar = rw("CreatedBy").ToString
            Else
                ' No row for this id, or no matching project: the caller gets Nothing, not a
                ' half-filled object.
                oEntete = Nothing
            End If

            ' Closed on the success path only; after a failure the reader is released by the
            ' Dispose in Finally.
            rw.Close()

            Return oEntete
        Catch ex As Exception
            ' The error is logged and swallowed. The resulting Nothing looks the same as a missing
            ' record, so callers cannot tell the two cases apart.
            ExceptionUtility.LogException(ex, "SES.sqlEntete.loadData")
            Return Nothing
        Finally

            If cmd IsNot Nothing Then cmd.Dispose()
            If rw IsNot Nothing Then rw.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Sauvegarde de l'entete
    ''' </summary>
    ''' <param name="oEntete"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function saveData(oEntete As SES.objEntete, userName As String) As String

        ' A null object is rejected before any database work. Success is signalled by an empty
        ' string, so callers test for "" rather than a flag. userName is used only in the UPDATE
        ' branch.
        If oEntete Is Nothing Then Return "Erreur : L'objet pour la sauvegarde est vide."

        Try


            ' An ID of 0 marks a header never saved, which is inserted and receives its new id.
            ' Any other value updates the existing row with that id.
            If oEntete.ID = 0 Then

                strSQL = "INSERT INTO "
                strSQL &= "SES.SES_Entete "
                strSQL &= "( "
                strSQL &= "ref_proj_id, "
                strSQL &= "clientContact, "
                strSQL &= "code, "
                strSQL &= "titre, "
                strSQL &= "ref_emp_no, "
                strSQL &= "ref_Bureau_id, "
                strSQL &= "ref_Projet_Etape_id, "
                strSQL &= "ref_Statut_id, "
                strSQL &= "ref_Sorte_Item_id, "
                strSQL &= "ref_taux_id, "
                strSQL &= "ref_Langue_id, "
                strSQL &= "dateProposition, "
                strSQL &= "description, "
                strSQL &= "pourcEscompte, "
                strSQL &= "pourcImprevue, "
                strSQL &= "pourcMajorationDepense, "
                strSQL &= "pourcMajorationSousTraitant, "
                strSQL &= "CreatedDate, "
                strSQL &= "CreatedBy "
                strSQL &= ") "
                ' OUTPUT INSERTED.id makes the INSERT return the generated id as a one-row result,
                ' which is the value stored back into oEntete.ID.
                strSQL &= "OUTPUT INSERTED.id "
                strSQL &= "VALUES  "
                strSQL &= "( "
                strSQL &= "@ref_proj_id, "
                strSQL &= "@clientContact, "
                strSQL &= "@code, "
                strSQL &= "@titre, "
                strSQL &= "@ref_emp_no, "
                strSQL &= "@ref_Bureau_id, "
                strSQL &= "@ref_Projet_Etape_id, "
                strSQL &= "@ref_Statut_id, "
                strSQL &= "@ref_Sorte_Item_id, "
                strSQL &= "@ref_taux_id, "
                strSQL &= "@ref_Langue_id, "
                strSQL &= "@dateProposition, "
                strSQL &= "@description, "
                strSQL &= "@pourcEscompte, "
                strSQL &= "@pourcImprevue, "
                strSQL &= "@pourcMajorationDepense, "
                strSQL &= "@pourcMajorationSousTraitant, "
                strSQL &= "@CreatedDate, "
                strSQL &= "@CreatedBy "
                strSQL &= ") "

                ' The caller's object changes in place. Afterwards its ID holds the new key, so a
                ' second saveData call on it takes the UPDATE branch instead of inserting again.
                ' The creation date and author come from the object, not from userName or Now.
                oEntete.ID = c_clsSQL_SES.Command_ExecuteReturn(strSQL,
                                          ParamSQL("@ref_proj_id", oEntete.ProjID),
                                          ParamSQL("@clientContact", oEntete.ClientContact),
                                          ParamSQL("@code", oEntete.Code),
                                          ParamSQL("@titre", oEntete.Titre),
                                          ParamSQL("@ref_emp_no", oEntete.EmpNo),
                                          ParamSQL("@ref_Bureau_id", oEntete.BureauID),
                                          ParamSQL("@ref_Projet_Etape_id", oEntete.EtapeID),
                                          ParamSQL("@ref_Statut_id", oEntete.StatutID),
                                          ParamSQL("@ref_Sorte_Item_id", oEntete.SorteItemID),
                                          ParamSQL("@ref_taux_id", oEntete.TauxID),
                                          ParamSQL("@ref_Langue_id", oEntete.LangueID),
                                          ParamSQL("@dateProposition", oEntete.DateProposition),
                                          ParamSQL("@description", oEntete.Description),
                                          ParamSQL("@pourcEscompte", oEntete.PourcEscompte),
                                          ParamSQL("@pourcImprevue", oEntete.PourcImprevue),
                                          ParamSQL("@pourcMajorationDepense", oEntete.PourcMajDepense),
                                          ParamSQL("@pourcMajorationSousTraitant", oEntete.PourcMajSousTraitant),
                                          ParamSQL("@CreatedDate", oEntete.CreationDate),
                                          ParamSQL("@CreatedBy", oEntete.CreationPar))

            Else

                ' The update rewrites every editable column and stamps UpdatedDate and UpdatedBy,
                ' leaving CreatedDate and CreatedBy as they were.
                strSQL = "UPDATE "
                strSQL &= "SES.SES_Entete "
                strSQL &= "SET "
                strSQL &= "ref_proj_id=@ref_proj_id, "
                strSQL &= "clientContact=@clientContact, "
                strSQL &= "code=@code, "
                strSQL &= "titre=@titre, "
                strSQL &= "ref_emp_no=@ref_emp_no, "
                strSQL &= "ref_Bureau_id=@ref_Bureau_id, "
                strSQL &= "ref_Projet_Etape_id=@ref_Projet_Etape_id, "
                strSQL &= "ref_Statut_id=@ref_Statut_id, "
                strSQL &= "ref_Sorte_Item_id=@ref_Sorte_Item_id, "
                strSQL &= "ref_taux_id=@ref_taux_id, "
                strSQL &= "ref_Langue_id=@ref_Langue_id, "
                strSQL &= "dateProposition=@dateProposition, "
                strSQL &= "description=@description, "
                strSQL &= "pourcEscompte=@pourcEscompte, "
                strSQL &= "pourcImprevue=@pourcImprevue, "
                strSQL &= "pourcMajorationDepense=@pourcMajorationDepense, "
                strSQL &= "pourcMajorationSousTraitant=@pourcMajorationSousTraitant, "
                strSQL &= "UpdatedDate=@UpdatedDate, "
                strSQL &= "UpdatedBy=@UpdatedBy "
                strSQL &= "WHERE "
                strSQL &= "id=@id "

                ' UpdatedDate takes Now from the application's clock, not the database server's.
                ' userName is recorded as UpdatedBy.
                c_clsSQL_SES.Command_Execute(strSQL,
                                          ParamSQL("@id", oEntete.ID),
                                          ParamSQL("@ref_proj_id", oEntete.ProjID),
                                          ParamSQL("@clientContact", oEntete.ClientContact),
                                          ParamSQL("@code", oEntete.Code),
                                          ParamSQL("@titre", oEntete.Titre),
                                          ParamSQL("@ref_emp_no", oEntete.EmpNo),
                                          ParamSQL("@ref_Bureau_id", oEntete.BureauID),
                                          ParamSQL("@ref_Projet_Etape_id", oEntete.EtapeID),
                                          ParamSQL("@ref_Statut_id", oEntete.StatutID),
                                          ParamSQL("@ref_Sorte_Item_id", oEntete.SorteItemID),
                                          ParamSQL("@ref_taux_id", oEntete.TauxID),
                                          ParamSQL("@ref_Langue_id", oEntete.LangueID),
                                          ParamSQL("@dateProposition", oEntete.DateProposition),
                                          ParamSQL("@description", oEntete.Description),
                                          ParamSQL("@pourcEscompte", oEntete.PourcEscompte),
                                          ParamSQL("@pourcImprevue", oEntete.PourcImprevue),
                                          ParamSQL("@pourcMajorationDepense", oEntete.PourcMajDepense),
                                          ParamSQL("@pourcMajorationSousTraitant", oEntete.PourcMajSousTraitant),
                                          ParamSQL("@UpdatedDate", Now),
                                          ParamSQL("@UpdatedBy", userName))

            End If

            ' An empty string means success. Both failure paths return text starting with "Erreur
            ' :", the null-object check and the Catch.
            Return ""

        Catch ex As Exception
            ' The exception is logged, and its message is handed back inside the returned string
            ' instead of being rethrown.
            ExceptionUtility.LogException(ex, "SES.sqlEntete.saveData")
            Return "Erreur :" & ex.Message
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Reads only the discount percentage of one header. Id 0, a missing row, a NULL value and a
    ''' database error all yield 0, so a 0 result cannot be told apart from a real zero discount.
    ''' </summary>
    Public Shared Function getPourcEscompte(id As Integer) As Decimal

        Dim rw As IDataReader = Nothing
        Dim cmd As SqlCommand = Nothing

        Dim pourcEscompte As Decimal = 0D

        ' Id 0 returns 0 at once, without a query.
        If id = 0 Then Return 0D

        Try

            strSQL = "SELECT "
            strSQL &= "EN.pourcEscompte "
            ' Unlike loadData, this query has no join to the project view, so it still finds
            ' headers whose project is absent there.
            strSQL &= "FROM SES.Entete AS EN "
            strSQL &= "WHERE EN.id=@id "


            cmd = New SqlCommand(strSQL, clsGCN_SES.GCN_ObtenirConnexion)
            cmd.Parameters.AddWithValue("@id", id)

            rw = cmd.ExecuteReader(CommandBehavior.SingleRow)
            If rw.Read Then
                ' A NULL here cannot convert to Decimal; it raises into the Catch and also ends as
                ' 0.
                pourcEscompte = rw("pourcEscompte")
            End If

            rw.Close()

            Return pourcEscompte
        Catch ex As Exception
            ExceptionUtility.LogException(ex, "SES.sqlEntete.getPourcEscompte")
            Return 0D
        Finally

            If cmd IsNot Nothing Then cmd.Dispose()
            If rw IsNot Nothing Then rw.Dispose()
        End Try

    End Function

End Class
End Namespace
