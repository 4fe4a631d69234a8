-- catalog: Dalrimex
-- Catalogue Dalrimex (lu par c_clsSQL / clsGCN_CN) : employés, bureaux, disciplines, projets,
-- sécurité, paramètres système, unités d'affaire et taux Garledor de l'année.
CREATE SCHEMA UA
GO

CREATE TABLE CG_BUREAU (
    bureau_no int NOT NULL PRIMARY KEY,
    bureau_nom nvarchar(100) NOT NULL
)
CREATE TABLE CG_DISCIPLINE (
    discipline_no int NOT NULL PRIMARY KEY,
    discipline_nom nvarchar(100) NOT NULL
)
CREATE TABLE CG_EMPLOYE (
    emp_no nvarchar(10) NOT NULL PRIMARY KEY,
    emp_nom nvarchar(100) NOT NULL,
    emp_prenom nvarchar(100) NOT NULL,
    emp_usager_cylavel nvarchar(50) NULL,
    emp_telposte nvarchar(20) NULL,
    emp_email_interne nvarchar(255) NULL,
    ref_supervis_no_remplacant nvarchar(10) NOT NULL,
    ref_bureau_no int NOT NULL,
    ref_discipline_no int NOT NULL,
    ref_di_id_UA int NOT NULL,
    emp_actif bit NOT NULL,
    emp_actif_paye bit NOT NULL
)
CREATE TABLE CG_PROJET (
    proj_id int NOT NULL PRIMARY KEY,
    proj_no nvarchar(20) NOT NULL,
    proj_titre nvarchar(255) NOT NULL,
    proj_client_nom nvarchar(255) NULL,
    ref_emp_no_remplacant nvarchar(10) NULL,
    ref_emp_no_adjoint nvarchar(10) NULL,
    ref_statut_proj int NOT NULL
)
CREATE TABLE CG_SECURITE (
    sec_id int NOT NULL PRIMARY KEY,
    sec_description nvarchar(255) NULL,
    ref_proj_id int NOT NULL,
    sec_quartesien_exclu bit NOT NULL,
    sec_defi_client_exclu bit NOT NULL,
    sec_infopro_exclu bit NOT NULL,
    sec_sap_exclu bit NOT NULL,
    sec_archive_exclu bit NOT NULL,
    sec_ft_exclu bit NOT NULL,
    sec_reseaux_exclu bit NOT NULL
)
CREATE TABLE CG_SECURITE_DROIT (
    id int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    ref_sec_id int NOT NULL,
    ref_emp_no nvarchar(10) NOT NULL,
    sec_droit_quartesien bit NOT NULL,
    sec_droit_defi_client bit NOT NULL,
    sec_droit_infopro bit NOT NULL,
    sec_droit_sap bit NOT NULL,
    sec_droit_archive bit NOT NULL,
    sec_droit_ft bit NOT NULL,
    sec_droit_reseaux bit NOT NULL
)
CREATE TABLE CG_BOOTSYST (
    firmname nvarchar(50) NOT NULL PRIMARY KEY,
    annee_pour_taux_garledor int NOT NULL
)
-- Taux Garledor standards, par année et par classe
CREATE TABLE CG_TAUX_GARLEDOR (
    id int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    annee int NOT NULL,
    classID int NOT NULL,
    classNom nvarchar(100) NOT NULL,
    taux decimal(10,2) NOT NULL,
    ordre int NOT NULL
)
-- Taux Garledor propre à un employé, par année (0 tant qu'il n'est pas établi)
CREATE TABLE CG_TAUX_GARLEDOR_EMPLOYE (
    id int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    emp_no nvarchar(10) NOT NULL,
    annee int NOT NULL,
    ref_classID int NOT NULL,
    taux decimal(10,2) NOT NULL
)
CREATE TABLE UA.Unite_affaire (
    ua_id int NOT NULL PRIMARY KEY,
    ua_nom nvarchar(100) NOT NULL,
    ref_emp_no_remplacant nvarchar(10) NOT NULL,
    ref_emp_no_adj_adm nvarchar(10) NULL,
    ua_actif bit NOT NULL
)
CREATE TABLE UA.moe_mop (
    di_id int NOT NULL PRIMARY KEY,
    di_nom nvarchar(100) NOT NULL,
    ref_ua_id int NOT NULL,
    ref_emp_no_remplacant nvarchar(10) NOT NULL,
    charge_approbation_externe bit NOT NULL,
    di_actif bit NOT NULL
)
CREATE TABLE UA.Directeur (
    d_id int NOT NULL PRIMARY KEY,
    d_nom nvarchar(100) NOT NULL,
    ref_di_id int NOT NULL,
    ref_emp_no_remplacant nvarchar(10) NOT NULL,
    d_actif bit NOT NULL
)
GO

-- Données
INSERT INTO CG_BUREAU (bureau_no, bureau_nom) VALUES (1, N'Montréal')
INSERT INTO CG_BUREAU (bureau_no, bureau_nom) VALUES (2, N'Québec')
INSERT INTO CG_DISCIPLINE (discipline_no, discipline_nom) VALUES (10, N'Génie civil')
INSERT INTO CG_DISCIPLINE (discipline_no, discipline_nom) VALUES (20, N'Génie électrique')
INSERT INTO CG_DISCIPLINE (discipline_no, discipline_nom) VALUES (90, N'Administration')

-- 3712 : Admin (numéro fixe dans Usager.Employe.fillData) et responsable de l'unité, du MOE/MOP et
-- de la direction ; 4101 : droit 306 (BOSS), chargé du projet 1 ; 4525 : employé normal.
INSERT INTO CG_EMPLOYE (emp_no, emp_nom, emp_prenom, emp_usager_cylavel, emp_telposte, emp_email_interne, ref_supervis_no_remplacant, ref_bureau_no, ref_discipline_no, ref_di_id_UA, emp_actif, emp_actif_paye)
    VALUES (N'3712', N'Tremblay', N'Julie', N'jtremblay', N'2201', N'jtremblay@entreprise.example', N'3712', 1, 90, 1, 1, 1)
INSERT INTO CG_EMPLOYE (emp_no, emp_nom, emp_prenom, emp_usager_cylavel, emp_telposte, emp_email_interne, ref_supervis_no_remplacant, ref_bureau_no, ref_discipline_no, ref_di_id_UA, emp_actif, emp_actif_paye)
    VALUES (N'4101', N'Gagnon', N'Marc', N'mgagnon', N'2245', N'mgagnon@entreprise.example', N'3712', 1, 10, 1, 1, 1)
INSERT INTO CG_EMPLOYE (emp_no, emp_nom, emp_prenom, emp_usager_cylavel, emp_telposte, emp_email_interne, ref_supervis_no_remplacant, ref_bureau_no, ref_discipline_no, ref_di_id_UA, emp_actif, emp_actif_paye)
    VALUES (N'4525', N'Roy', N'Louise', N'lroy', N'2310', N'lroy@entreprise.example', N'4101', 2, 20, 1, 1, 1)

INSERT INTO UA.Unite_affaire (ua_id, ua_nom, ref_emp_no_remplacant, ref_emp_no_adj_adm, ua_actif) VALUES (1, N'Infrastructures', N'3712', N'4101', 1)
INSERT INTO UA.moe_mop (di_id, di_nom, ref_ua_id, ref_emp_no_remplacant, charge_approbation_externe, di_actif) VALUES (1, N'MOE Transport', 1, N'3712', 0, 1)
INSERT INTO UA.Directeur (d_id, d_nom, ref_di_id, ref_emp_no_remplacant, d_actif) VALUES (1, N'Direction Transport', 1, N'3712', 1)

INSERT INTO CG_PROJET (proj_id, proj_no, proj_titre, proj_client_nom, ref_emp_no_remplacant, ref_emp_no_adjoint, ref_statut_proj)
    VALUES (1, N'P-2024-001', N'Réfection du boulevard Central', N'Ville de Saint-Laurent', N'4101', N'3712', 1)
INSERT INTO CG_PROJET (proj_id, proj_no, proj_titre, proj_client_nom, ref_emp_no_remplacant, ref_emp_no_adjoint, ref_statut_proj)
    VALUES (2, N'P-2024-002', N'Poste de pompage Nord', N'Régie des eaux du Nord', N'4101', N'3712', 3)

INSERT INTO CG_SECURITE (sec_id, sec_description, ref_proj_id, sec_quartesien_exclu, sec_defi_client_exclu, sec_infopro_exclu, sec_sap_exclu, sec_archive_exclu, sec_ft_exclu, sec_reseaux_exclu)
    VALUES (100, N'Accès SES', 0, 0, 0, 0, 0, 0, 0, 0)
INSERT INTO CG_SECURITE (sec_id, sec_description, ref_proj_id, sec_quartesien_exclu, sec_defi_client_exclu, sec_infopro_exclu, sec_sap_exclu, sec_archive_exclu, sec_ft_exclu, sec_reseaux_exclu)
    VALUES (110, N'Projet P-2024-001', 1, 0, 0, 0, 0, 1, 0, 0)
INSERT INTO CG_SECURITE (sec_id, sec_description, ref_proj_id, sec_quartesien_exclu, sec_defi_client_exclu, sec_infopro_exclu, sec_sap_exclu, sec_archive_exclu, sec_ft_exclu, sec_reseaux_exclu)
    VALUES (306, N'Gestion de la sécurité', 0, 0, 0, 0, 0, 0, 0, 0)
INSERT INTO CG_SECURITE_DROIT (ref_sec_id, ref_emp_no, sec_droit_quartesien, sec_droit_defi_client, sec_droit_infopro, sec_droit_sap, sec_droit_archive, sec_droit_ft, sec_droit_reseaux) VALUES (100, N'3712', 1, 1, 1, 1, 1, 1, 1)
INSERT INTO CG_SECURITE_DROIT (ref_sec_id, ref_emp_no, sec_droit_quartesien, sec_droit_defi_client, sec_droit_infopro, sec_droit_sap, sec_droit_archive, sec_droit_ft, sec_droit_reseaux) VALUES (110, N'3712', 1, 1, 1, 1, 0, 1, 1)
INSERT INTO CG_SECURITE_DROIT (ref_sec_id, ref_emp_no, sec_droit_quartesien, sec_droit_defi_client, sec_droit_infopro, sec_droit_sap, sec_droit_archive, sec_droit_ft, sec_droit_reseaux) VALUES (100, N'4101', 1, 0, 1, 0, 0, 1, 0)
INSERT INTO CG_SECURITE_DROIT (ref_sec_id, ref_emp_no, sec_droit_quartesien, sec_droit_defi_client, sec_droit_infopro, sec_droit_sap, sec_droit_archive, sec_droit_ft, sec_droit_reseaux) VALUES (306, N'4101', 1, 1, 1, 1, 1, 1, 1)
INSERT INTO CG_SECURITE_DROIT (ref_sec_id, ref_emp_no, sec_droit_quartesien, sec_droit_defi_client, sec_droit_infopro, sec_droit_sap, sec_droit_archive, sec_droit_ft, sec_droit_reseaux) VALUES (100, N'4525', 0, 0, 1, 0, 0, 1, 0)

INSERT INTO CG_BOOTSYST (firmname, annee_pour_taux_garledor) VALUES (N'Dalrimex', 2025)

INSERT INTO CG_TAUX_GARLEDOR (annee, classID, classNom, taux, ordre) VALUES (2024, 1, N'Ingénieur principal', 150.00, 10)
INSERT INTO CG_TAUX_GARLEDOR (annee, classID, classNom, taux, ordre) VALUES (2024, 2, N'Ingénieur', 120.00, 20)
INSERT INTO CG_TAUX_GARLEDOR (annee, classID, classNom, taux, ordre) VALUES (2025, 1, N'Ingénieur principal', 155.00, 10)
INSERT INTO CG_TAUX_GARLEDOR (annee, classID, classNom, taux, ordre) VALUES (2025, 2, N'Ingénieur', 125.00, 20)
INSERT INTO CG_TAUX_GARLEDOR (annee, classID, classNom, taux, ordre) VALUES (2025, 3, N'Technicien', 90.00, 30)
INSERT INTO CG_TAUX_GARLEDOR (annee, classID, classNom, taux, ordre) VALUES (2025, 4, N'Dessinateur', 75.00, 40)
INSERT INTO CG_TAUX_GARLEDOR (annee, classID, classNom, taux, ordre) VALUES (2025, 5, N'Adjoint administratif', 60.00, 50)
-- Louise Roy n'a pas encore de taux : 0, refusé par tauxGarledor
INSERT INTO CG_TAUX_GARLEDOR_EMPLOYE (emp_no, annee, ref_classID, taux) VALUES (N'3712', 2025, 1, 160.00)
INSERT INTO CG_TAUX_GARLEDOR_EMPLOYE (emp_no, annee, ref_classID, taux) VALUES (N'4101', 2025, 2, 130.00)
INSERT INTO CG_TAUX_GARLEDOR_EMPLOYE (emp_no, annee, ref_classID, taux) VALUES (N'4525', 2025, 3, 0.00)
GO
