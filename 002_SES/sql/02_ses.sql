-- catalog: SES
-- Catalogue SES (c_clsSQL_SES / clsGCN_SES) : entêtes d'estimation, listes, disciplines, items,
-- WBS, heures, taux choisis, journal des courriels, et vues sur Dalrimex (schéma dbDalrimex).
CREATE SCHEMA SES
GO
CREATE SCHEMA LST
GO
CREATE SCHEMA WP
GO
CREATE SCHEMA Item
GO
CREATE SCHEMA dbDalrimex
GO

-- Vues sur le catalogue Dalrimex
CREATE VIEW dbDalrimex.vuEmploye AS
SELECT E.emp_no, E.emp_nom + ', ' + E.emp_prenom AS employe, E.emp_nom, E.emp_prenom,
       E.emp_usager_cylavel, E.emp_email_interne, E.emp_actif, E.emp_actif_paye
FROM Dalrimex.dbo.CG_EMPLOYE AS E
GO
CREATE VIEW dbDalrimex.vuProjet AS
SELECT P.proj_id, P.proj_no, P.proj_titre, CP.emp_prenom + ' ' + CP.emp_nom AS empNomCP,
       P.proj_client_nom AS clientNom, P.ref_statut_proj
FROM Dalrimex.dbo.CG_PROJET AS P
LEFT JOIN Dalrimex.dbo.CG_EMPLOYE AS CP ON CP.emp_no=P.ref_emp_no_remplacant
GO
CREATE VIEW dbDalrimex.vuTaux_Garledor AS
SELECT T.annee, T.classID, T.classNom, T.taux, T.ordre
FROM Dalrimex.dbo.CG_TAUX_GARLEDOR AS T
GO
-- Taux des employés pour l'année des taux Garledor (CG_BOOTSYST)
CREATE VIEW dbDalrimex.vuTaux_Garledor_Employe AS
SELECT E.emp_no, E.emp_nom + ', ' + E.emp_prenom AS employe, TE.annee, TE.ref_classID AS classID, T.classNom, TE.taux
FROM Dalrimex.dbo.CG_TAUX_GARLEDOR_EMPLOYE AS TE
INNER JOIN Dalrimex.dbo.CG_BOOTSYST AS B ON B.annee_pour_taux_garledor=TE.annee AND B.firmname='Dalrimex'
INNER JOIN Dalrimex.dbo.CG_EMPLOYE AS E ON E.emp_no=TE.emp_no
INNER JOIN Dalrimex.dbo.CG_TAUX_GARLEDOR AS T ON T.classID=TE.ref_classID AND T.annee=TE.annee
WHERE E.emp_actif=1
GO

-- Listes
CREATE TABLE LST.Bureau (id int NOT NULL PRIMARY KEY, nom_FR nvarchar(100) NOT NULL, nom_EN nvarchar(100) NULL, ordre int NOT NULL, actif bit NOT NULL, DeletedDate datetime NULL)
CREATE TABLE LST.Projet_Etape (id int NOT NULL PRIMARY KEY, nom_FR nvarchar(100) NOT NULL, nom_EN nvarchar(100) NULL, ordre int NOT NULL, actif bit NOT NULL, DeletedDate datetime NULL)
CREATE TABLE LST.Statut (id int NOT NULL PRIMARY KEY, nom_FR nvarchar(100) NOT NULL, nom_EN nvarchar(100) NULL, ordre int NOT NULL, actif bit NOT NULL, DeletedDate datetime NULL)
CREATE TABLE LST.Sorte_Item (id int NOT NULL PRIMARY KEY, nom_FR nvarchar(100) NOT NULL, nom_EN nvarchar(100) NULL, ordre int NOT NULL, actif bit NOT NULL, DeletedDate datetime NULL)
CREATE TABLE LST.Taux (id int NOT NULL PRIMARY KEY, nom_FR nvarchar(100) NOT NULL, nom_EN nvarchar(100) NULL, ordre int NOT NULL, actif bit NOT NULL, DeletedDate datetime NULL)
CREATE TABLE LST.Langue (id int NOT NULL PRIMARY KEY, nom_FR nvarchar(100) NOT NULL, nom_EN nvarchar(100) NULL, ordre int NOT NULL, actif bit NOT NULL, DeletedDate datetime NULL)

-- Disciplines : la ligne 0 (vide) est le choix « aucune » des listes de heureModele
CREATE TABLE WP.Discipline (id int NOT NULL PRIMARY KEY, nom_FR nvarchar(100) NOT NULL, nom_EN nvarchar(100) NULL, actif bit NOT NULL, DeletedDate datetime NULL)
CREATE TABLE WP.SousDiscipline (id int NOT NULL PRIMARY KEY, ref_Discipline_id int NOT NULL, nom_FR nvarchar(100) NOT NULL, nom_EN nvarchar(100) NULL, actif bit NOT NULL, DeletedDate datetime NULL)

-- Items à trois niveaux (une ligne par item du niveau 3)
CREATE TABLE Item.Dalrimex (
    id int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    niv1_id int NOT NULL, niv1_nom_FR nvarchar(255) NOT NULL,
    niv2_id int NOT NULL, niv2_nom_FR nvarchar(255) NOT NULL,
    niv3_id int NOT NULL, niv3_nom_FR nvarchar(255) NOT NULL
)

-- Entête d'estimation (écrite ici, lue par la vue SES.Entete)
CREATE TABLE SES.SES_Entete (
    id int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    ref_proj_id int NOT NULL,
    clientContact nvarchar(255) NULL,
    code nvarchar(50) NULL,
    titre nvarchar(255) NULL,
    ref_emp_no nvarchar(10) NULL,
    ref_Bureau_id int NOT NULL,
    ref_Projet_Etape_id int NOT NULL,
    ref_Statut_id int NOT NULL,
    ref_Sorte_Item_id int NOT NULL,
    ref_taux_id int NOT NULL,
    ref_Langue_id int NOT NULL,
    dateProposition datetime NOT NULL,
    description nvarchar(max) NULL,
    pourcEscompte decimal(5,2) NOT NULL,
    pourcImprevue decimal(5,2) NOT NULL,
    pourcMajorationDepense decimal(5,2) NOT NULL,
    pourcMajorationSousTraitant decimal(5,2) NOT NULL,
    CreatedDate datetime NOT NULL DEFAULT getDate(),
    CreatedBy nvarchar(100) NULL,
    UpdatedDate datetime NULL,
    UpdatedBy nvarchar(100) NULL,
    DeletedDate datetime NULL,
    DeletedBy nvarchar(100) NULL
)

-- WBS d'une estimation (ref_parent_id 0 : premier niveau ; codeWBS : codes des parents et du WBS)
CREATE TABLE SES.SES_WBS (
    id int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    ref_Entete_id int NOT NULL,
    ref_parent_id int NOT NULL,
    code nvarchar(50) NOT NULL,
    codeWBS nvarchar(255) NOT NULL,
    nom nvarchar(255) NOT NULL,
    CreatedDate datetime NOT NULL DEFAULT getDate(),
    CreatedBy nvarchar(100) NULL,
    UpdatedDate datetime NULL,
    UpdatedBy nvarchar(100) NULL,
    DeletedDate datetime NULL,
    DeletedBy nvarchar(100) NULL
)

-- Heures d'une estimation, par WBS, discipline et item du niveau 3
CREATE TABLE SES.SES_Heure (
    id int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    ref_Entete_id int NOT NULL,
    ref_WBS_id int NOT NULL,
    ref_Discipline_id int NOT NULL,
    ref_SousDiscipline_id int NOT NULL,
    ref_niv1_id int NOT NULL,
    ref_niv2_id int NOT NULL,
    ref_niv3_id int NOT NULL,
    heures decimal(10,2) NOT NULL,
    CreatedDate datetime NOT NULL DEFAULT getDate(),
    CreatedBy nvarchar(100) NULL,
    DeletedDate datetime NULL,
    DeletedBy nvarchar(100) NULL
)

-- Taux Garledor choisis pour une estimation : taux standard (ref_taux_id = classID, ref_emp_no '0000')
-- ou taux d'employé (ref_taux_id 0, ref_emp_no = numéro d'employé)
CREATE TABLE SES.SES_Taux_Garledor (
    id int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    ref_Entete_id int NOT NULL,
    ref_taux_id int NOT NULL,
    ref_emp_no nvarchar(10) NOT NULL,
    nom nvarchar(255) NOT NULL,
    taux decimal(10,2) NOT NULL,
    ordre int NOT NULL,
    CreatedDate datetime NOT NULL DEFAULT getDate(),
    CreatedBy nvarchar(100) NULL,
    UpdatedDate datetime NULL,
    UpdatedBy nvarchar(100) NULL,
    DeletedDate datetime NULL,
    DeletedBy nvarchar(100) NULL
)

-- Journal des courriels envoyés ou en échec (Email.Courriel)
CREATE TABLE SES.SES_Courriel (
    id int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    adresseSource nvarchar(255) NULL,
    adresseDestination nvarchar(1000) NULL,
    adresseCC nvarchar(1000) NULL,
    msgEnvoyer bit NOT NULL,
    msgSujet nvarchar(500) NULL,
    msgBody nvarchar(max) NULL,
    msgErreur nvarchar(max) NULL,
    CreatedDate datetime NOT NULL DEFAULT getDate()
)
GO

CREATE VIEW SES.Entete AS
SELECT id, ref_proj_id, clientContact, code, titre, ref_emp_no, ref_Bureau_id, ref_Projet_Etape_id,
       ref_Statut_id, ref_Sorte_Item_id, ref_taux_id, ref_Langue_id, dateProposition, description,
       pourcEscompte, pourcImprevue, pourcMajorationDepense, pourcMajorationSousTraitant,
       CreatedDate, CreatedBy, UpdatedDate, UpdatedBy
FROM SES.SES_Entete
WHERE DeletedDate IS NULL
GO

-- Données des listes
INSERT INTO LST.Bureau (id, nom_FR, nom_EN, ordre, actif) VALUES (1, N'Montréal', N'Montreal', 1, 1)
INSERT INTO LST.Bureau (id, nom_FR, nom_EN, ordre, actif) VALUES (2, N'Québec', N'Quebec City', 2, 1)
INSERT INTO LST.Bureau (id, nom_FR, nom_EN, ordre, actif) VALUES (3, N'Sherbrooke', N'Sherbrooke', 3, 1)
INSERT INTO LST.Projet_Etape (id, nom_FR, nom_EN, ordre, actif) VALUES (1, N'Avant-projet', N'Preliminary', 1, 1)
INSERT INTO LST.Projet_Etape (id, nom_FR, nom_EN, ordre, actif) VALUES (2, N'Plans et devis', N'Plans and specifications', 2, 1)
INSERT INTO LST.Projet_Etape (id, nom_FR, nom_EN, ordre, actif) VALUES (3, N'Surveillance', N'Site supervision', 3, 1)
INSERT INTO LST.Statut (id, nom_FR, nom_EN, ordre, actif) VALUES (1, N'En préparation', N'In preparation', 1, 1)
INSERT INTO LST.Statut (id, nom_FR, nom_EN, ordre, actif) VALUES (2, N'Déposée', N'Submitted', 2, 1)
INSERT INTO LST.Statut (id, nom_FR, nom_EN, ordre, actif) VALUES (3, N'Acceptée', N'Accepted', 3, 1)
INSERT INTO LST.Statut (id, nom_FR, nom_EN, ordre, actif) VALUES (4, N'Refusée', N'Refused', 4, 1)
INSERT INTO LST.Sorte_Item (id, nom_FR, nom_EN, ordre, actif) VALUES (1, N'Items Dalrimex', N'Dalrimex items', 1, 1)
INSERT INTO LST.Sorte_Item (id, nom_FR, nom_EN, ordre, actif) VALUES (2, N'Items du client', N'Client items', 2, 1)
INSERT INTO LST.Taux (id, nom_FR, nom_EN, ordre, actif) VALUES (1, N'Taux Garledor', N'Garledor rates', 1, 1)
INSERT INTO LST.Taux (id, nom_FR, nom_EN, ordre, actif) VALUES (2, N'Taux CYLAVEL', N'CYLAVEL rates', 2, 1)
INSERT INTO LST.Langue (id, nom_FR, nom_EN, ordre, actif) VALUES (1, N'Français', N'French', 1, 1)
INSERT INTO LST.Langue (id, nom_FR, nom_EN, ordre, actif) VALUES (2, N'Anglais', N'English', 2, 1)

-- Disciplines et sous-disciplines (Électrique n'en a qu'une : heureModele la choisit d'office)
INSERT INTO WP.Discipline (id, nom_FR, nom_EN, actif) VALUES (0, N'', N'', 1)
INSERT INTO WP.Discipline (id, nom_FR, nom_EN, actif) VALUES (1, N'Civil', N'Civil', 1)
INSERT INTO WP.Discipline (id, nom_FR, nom_EN, actif) VALUES (2, N'Électrique', N'Electrical', 1)
INSERT INTO WP.Discipline (id, nom_FR, nom_EN, actif) VALUES (3, N'Mécanique', N'Mechanical', 1)
INSERT INTO WP.Discipline (id, nom_FR, nom_EN, actif) VALUES (4, N'Structure', N'Structural', 1)
INSERT INTO WP.SousDiscipline (id, ref_Discipline_id, nom_FR, nom_EN, actif) VALUES (0, 0, N'', N'', 1)
INSERT INTO WP.SousDiscipline (id, ref_Discipline_id, nom_FR, nom_EN, actif) VALUES (1, 1, N'Voirie', N'Roads', 1)
INSERT INTO WP.SousDiscipline (id, ref_Discipline_id, nom_FR, nom_EN, actif) VALUES (2, 1, N'Drainage', N'Drainage', 1)
INSERT INTO WP.SousDiscipline (id, ref_Discipline_id, nom_FR, nom_EN, actif) VALUES (3, 1, N'Aqueduc', N'Water supply', 1)
INSERT INTO WP.SousDiscipline (id, ref_Discipline_id, nom_FR, nom_EN, actif) VALUES (4, 2, N'Éclairage', N'Lighting', 1)
INSERT INTO WP.SousDiscipline (id, ref_Discipline_id, nom_FR, nom_EN, actif) VALUES (5, 3, N'Ventilation', N'Ventilation', 1)
INSERT INTO WP.SousDiscipline (id, ref_Discipline_id, nom_FR, nom_EN, actif) VALUES (6, 3, N'Plomberie', N'Plumbing', 1)
INSERT INTO WP.SousDiscipline (id, ref_Discipline_id, nom_FR, nom_EN, actif) VALUES (7, 4, N'Béton', N'Concrete', 1)
INSERT INTO WP.SousDiscipline (id, ref_Discipline_id, nom_FR, nom_EN, actif) VALUES (8, 4, N'Acier', N'Steel', 1)

INSERT INTO Item.Dalrimex (niv1_id, niv1_nom_FR, niv2_id, niv2_nom_FR, niv3_id, niv3_nom_FR) VALUES (1, N'Études préliminaires', 11, N'Relevés', 111, N'Relevé topographique')
INSERT INTO Item.Dalrimex (niv1_id, niv1_nom_FR, niv2_id, niv2_nom_FR, niv3_id, niv3_nom_FR) VALUES (1, N'Études préliminaires', 11, N'Relevés', 112, N'Inventaire des réseaux')
INSERT INTO Item.Dalrimex (niv1_id, niv1_nom_FR, niv2_id, niv2_nom_FR, niv3_id, niv3_nom_FR) VALUES (1, N'Études préliminaires', 12, N'Analyse', 121, N'Analyse des options')
INSERT INTO Item.Dalrimex (niv1_id, niv1_nom_FR, niv2_id, niv2_nom_FR, niv3_id, niv3_nom_FR) VALUES (2, N'Plans et devis', 21, N'Plans préliminaires', 211, N'Plans à 30 %')
INSERT INTO Item.Dalrimex (niv1_id, niv1_nom_FR, niv2_id, niv2_nom_FR, niv3_id, niv3_nom_FR) VALUES (2, N'Plans et devis', 21, N'Plans préliminaires', 212, N'Plans à 60 %')
INSERT INTO Item.Dalrimex (niv1_id, niv1_nom_FR, niv2_id, niv2_nom_FR, niv3_id, niv3_nom_FR) VALUES (2, N'Plans et devis', 22, N'Plans finaux', 221, N'Plans pour soumission')
INSERT INTO Item.Dalrimex (niv1_id, niv1_nom_FR, niv2_id, niv2_nom_FR, niv3_id, niv3_nom_FR) VALUES (2, N'Plans et devis', 22, N'Plans finaux', 222, N'Devis')

-- Entête 1 (projet 1 de Dalrimex)
INSERT INTO SES.SES_Entete (ref_proj_id, clientContact, code, titre, ref_emp_no, ref_Bureau_id, ref_Projet_Etape_id, ref_Statut_id, ref_Sorte_Item_id, ref_taux_id, ref_Langue_id,
    dateProposition, description, pourcEscompte, pourcImprevue, pourcMajorationDepense, pourcMajorationSousTraitant, CreatedDate, CreatedBy)
VALUES (1, N'Sophie Bélanger', N'SES-0001', N'Réfection du boulevard Central - offre de services', N'4101', 1, 2, 1, 1, 1, 1,
    '20250314', N'Plans et devis de la réfection du boulevard Central, phase 1.', 10.00, 5.00, 12.50, 8.00, '20250301', N'Julie Tremblay')

-- WBS de l'estimation 0 : 1 a un enfant (2), 3 a des heures, 4 est libre
INSERT INTO SES.SES_WBS (ref_Entete_id, ref_parent_id, code, codeWBS, nom, CreatedBy) VALUES (0, 0, N'1', N'1', N'Ingénierie', N'Julie Tremblay')
INSERT INTO SES.SES_WBS (ref_Entete_id, ref_parent_id, code, codeWBS, nom, CreatedBy) VALUES (0, 1, N'1', N'1.1', N'Conception routière', N'Julie Tremblay')
INSERT INTO SES.SES_WBS (ref_Entete_id, ref_parent_id, code, codeWBS, nom, CreatedBy) VALUES (0, 0, N'2', N'2', N'Gestion de projet', N'Julie Tremblay')
INSERT INTO SES.SES_WBS (ref_Entete_id, ref_parent_id, code, codeWBS, nom, CreatedBy) VALUES (0, 0, N'3', N'3', N'Surveillance des travaux', N'Julie Tremblay')
INSERT INTO SES.SES_Heure (ref_Entete_id, ref_WBS_id, ref_Discipline_id, ref_SousDiscipline_id, ref_niv1_id, ref_niv2_id, ref_niv3_id, heures, CreatedBy) VALUES (0, 3, 1, 1, 1, 11, 111, 24.00, N'Julie Tremblay')
INSERT INTO SES.SES_Heure (ref_Entete_id, ref_WBS_id, ref_Discipline_id, ref_SousDiscipline_id, ref_niv1_id, ref_niv2_id, ref_niv3_id, heures, CreatedBy) VALUES (0, 3, 2, 4, 2, 21, 211, 16.50, N'Julie Tremblay')

-- Taux déjà choisis pour l'entête 1
INSERT INTO SES.SES_Taux_Garledor (ref_Entete_id, ref_taux_id, ref_emp_no, nom, taux, ordre, CreatedBy) VALUES (1, 1, N'0000', N'Ingénieur principal', 155.00, 10, N'Julie Tremblay')
INSERT INTO SES.SES_Taux_Garledor (ref_Entete_id, ref_taux_id, ref_emp_no, nom, taux, ordre, CreatedBy) VALUES (1, 0, N'4101', N'Gagnon, Marc', 130.00, 1001, N'Julie Tremblay')
GO
