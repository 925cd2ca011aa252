Option Strict On
Option Explicit On

Namespace My.Resources

    Partial Friend Module Resources

        Friend ReadOnly Property _1036_FR_05_Agenda() As String
            Get
                Return ResourceManager.GetString("_1036_FR_05_Agenda", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_06_Media_Player() As String
            Get
                Return ResourceManager.GetString("_1036_FR_06_Media_Player", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_07_Adresse_Electronique() As String
            Get
                Return ResourceManager.GetString("_1036_FR_07_Adresse_Electronique", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_08_Internet() As String
            Get
                Return ResourceManager.GetString("_1036_FR_08_Internet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_09_Jeux() As String
            Get
                Return ResourceManager.GetString("_1036_FR_09_Jeux", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_10_Obveza() As String
            Get
                Return ResourceManager.GetString("_1036_FR_10_Obveza", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_11_Fonctions_de_service() As String
            Get
                Return ResourceManager.GetString("_1036_FR_11_Fonctions_de_service", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_12_Paramètres() As String
            Get
                Return ResourceManager.GetString("_1036_FR_12_Paramètres", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_13_Contacts() As String
            Get
                Return ResourceManager.GetString("_1036_FR_13_Contacts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_14_Quitter_WinLucy() As String
            Get
                Return ResourceManager.GetString("_1036_FR_14_Quitter_WinLucy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_15_Cronologia_aggiornamenti() As String
            Get
                Return ResourceManager.GetString("_1036_FR_15_Cronologia_aggiornamenti", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_16_Vie_privée() As String
            Get
                Return ResourceManager.GetString("_1036_FR_16_Vie_privée", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_16_Vie_privée2() As String
            Get
                Return ResourceManager.GetString("_1036_FR_16_Vie_privée2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_17_Gestion_des_fichiers() As String
            Get
                Return ResourceManager.GetString("_1036_FR_17_Gestion_des_fichiers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_18_Skype() As String
            Get
                Return ResourceManager.GetString("_1036_FR_18_Skype", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_19_Vie_privée_Feltre() As String
            Get
                Return ResourceManager.GetString("_1036_FR_19_Vie_privée_Feltre", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_20_Lecture_livres_audio() As String
            Get
                Return ResourceManager.GetString("_1036_FR_20_Lecture_livres_audio", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_21_Liste_des_discussions_sur_WinLucy() As String
            Get
                Return ResourceManager.GetString("_1036_FR_21_Liste_des_discussions_sur_WinLucy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_22_Briscola() As String
            Get
                Return ResourceManager.GetString("_1036_FR_22_Briscola", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_23_CILP_Feltre() As String
            Get
                Return ResourceManager.GetString("_1036_FR_23_CILP_Feltre", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_24_Libro_Parlato_UIC() As String
            Get
                Return ResourceManager.GetString("_1036_FR_24_Libro_Parlato_UIC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_25_Telebook_Cavazza() As String
            Get
                Return ResourceManager.GetString("_1036_FR_25_Telebook_Cavazza", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_26_NewsLetter_WinLucy() As String
            Get
                Return ResourceManager.GetString("_1036_FR_26_NewsLetter_WinLucy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_27_Text_books() As String
            Get
                Return ResourceManager.GetString("_1036_FR_27_Text_books", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1037() As String
            Get
                Return ResourceManager.GetString("_1037", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1038() As String
            Get
                Return ResourceManager.GetString("_1038", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1039() As String
            Get
                Return ResourceManager.GetString("_1039", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040() As String
            Get
                Return ResourceManager.GetString("_1040", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_00_Licenza() As String
            Get
                Return ResourceManager.GetString("_1040_IT_00_Licenza", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_01_Requisiti() As String
            Get
                Return ResourceManager.GetString("_1040_IT_01_Requisiti", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_02_Introduzione() As String
            Get
                Return ResourceManager.GetString("_1040_IT_02_Introduzione", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_03_Editor() As String
            Get
                Return ResourceManager.GetString("_1040_IT_03_Editor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_04_Organizer() As String
            Get
                Return ResourceManager.GetString("_1040_IT_04_Organizer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_05_Media() As String
            Get
                Return ResourceManager.GetString("_1040_IT_05_Media", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_06_Posta_elettronica() As String
            Get
                Return ResourceManager.GetString("_1040_IT_06_Posta_elettronica", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_07_Internet() As String
            Get
                Return ResourceManager.GetString("_1040_IT_07_Internet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_08_Cultura() As String
            Get
                Return ResourceManager.GetString("_1040_IT_08_Cultura", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_09_Gestione_file() As String
            Get
                Return ResourceManager.GetString("_1040_IT_09_Gestione_file", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_10_Giochi() As String
            Get
                Return ResourceManager.GetString("_1040_IT_10_Giochi", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_11_Offerte_Prodotti() As String
            Get
                Return ResourceManager.GetString("_1040_IT_11_Offerte_Prodotti", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_12_Funzioni_di_servizio() As String
            Get
                Return ResourceManager.GetString("_1040_IT_12_Funzioni_di_servizio", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_13_Impostazioni() As String
            Get
                Return ResourceManager.GetString("_1040_IT_13_Impostazioni", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_14_Esci_da_WinLucy() As String
            Get
                Return ResourceManager.GetString("_1040_IT_14_Esci_da_WinLucy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_15_Contatti() As String
            Get
                Return ResourceManager.GetString("_1040_IT_15_Contatti", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_16_Cronologia_aggiornamenti() As String
            Get
                Return ResourceManager.GetString("_1040_IT_16_Cronologia_aggiornamenti", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_16_Privacy_Email() As String
            Get
                Return ResourceManager.GetString("_1040_IT_16_Privacy_Email", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_16_Privacy_Generica_Servizio() As String
            Get
                Return ResourceManager.GetString("_1040_IT_16_Privacy_Generica_Servizio", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_17_Gestione_file() As String
            Get
                Return ResourceManager.GetString("_1040_IT_17_Gestione_file", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_18_Skype() As String
            Get
                Return ResourceManager.GetString("_1040_IT_18_Skype", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_19_PrivacyFeltre() As String
            Get
                Return ResourceManager.GetString("_1040_IT_19_PrivacyFeltre", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_20_Lettore_Audiolibri() As String
            Get
                Return ResourceManager.GetString("_1040_IT_20_Lettore_Audiolibri", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_21_Lista_discussione_su_WinLucy() As String
            Get
                Return ResourceManager.GetString("_1040_IT_21_Lista_discussione_su_WinLucy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_22_Briscola() As String
            Get
                Return ResourceManager.GetString("_1040_IT_22_Briscola", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_23_CILP_Feltre() As String
            Get
                Return ResourceManager.GetString("_1040_IT_23_CILP_Feltre", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_24_Libro_Parlato_UIC() As String
            Get
                Return ResourceManager.GetString("_1040_IT_24_Libro_Parlato_UIC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_25_Telebook_Cavazza() As String
            Get
                Return ResourceManager.GetString("_1040_IT_25_Telebook_Cavazza", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_26_NewsLetter_WinLucy() As String
            Get
                Return ResourceManager.GetString("_1040_IT_26_NewsLetter_WinLucy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_27_Libri_in_formato_elettronico() As String
            Get
                Return ResourceManager.GetString("_1040_IT_27_Libri_in_formato_elettronico", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_28_Salotto_Per_Tutti() As String
            Get
                Return ResourceManager.GetString("_1040_IT_28_Salotto_Per_Tutti", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1040_IT_29_Vocabolario_Treccani() As String
            Get
                Return ResourceManager.GetString("_1040_IT_29_Vocabolario_Treccani", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1041() As String
            Get
                Return ResourceManager.GetString("_1041", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1042() As String
            Get
                Return ResourceManager.GetString("_1042", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1043() As String
            Get
                Return ResourceManager.GetString("_1043", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1044() As String
            Get
                Return ResourceManager.GetString("_1044", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1045() As String
            Get
                Return ResourceManager.GetString("_1045", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1046() As String
            Get
                Return ResourceManager.GetString("_1046", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1047() As String
            Get
                Return ResourceManager.GetString("_1047", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1048() As String
            Get
                Return ResourceManager.GetString("_1048", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1049() As String
            Get
                Return ResourceManager.GetString("_1049", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050() As String
            Get
                Return ResourceManager.GetString("_1050", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_00_Licenca() As String
            Get
                Return ResourceManager.GetString("_1050_HR_00_Licenca", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_01_Zahtjevi() As String
            Get
                Return ResourceManager.GetString("_1050_HR_01_Zahtjevi", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_02_Prvi_koraci() As String
            Get
                Return ResourceManager.GetString("_1050_HR_02_Prvi_koraci", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_03_Obrada_teksta() As String
            Get
                Return ResourceManager.GetString("_1050_HR_03_Obrada_teksta", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_04_Kontakti() As String
            Get
                Return ResourceManager.GetString("_1050_HR_04_Kontakti", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_05_Rokovnik() As String
            Get
                Return ResourceManager.GetString("_1050_HR_05_Rokovnik", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_06_Glazbeni_svirac() As String
            Get
                Return ResourceManager.GetString("_1050_HR_06_Glazbeni_svirac", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_07_E_posta() As String
            Get
                Return ResourceManager.GetString("_1050_HR_07_E_posta", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_08_Internet() As String
            Get
                Return ResourceManager.GetString("_1050_HR_08_Internet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_09_Igre() As String
            Get
                Return ResourceManager.GetString("_1050_HR_09_Igre", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_10_Obveza() As String
            Get
                Return ResourceManager.GetString("_1050_HR_10_Obveza", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_11_Usluzni_programi() As String
            Get
                Return ResourceManager.GetString("_1050_HR_11_Usluzni_programi", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_12_Postavke() As String
            Get
                Return ResourceManager.GetString("_1050_HR_12_Postavke", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_13_Kontaktirajte_nas() As String
            Get
                Return ResourceManager.GetString("_1050_HR_13_Kontaktirajte_nas", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_14_Napusti_WinLucy() As String
            Get
                Return ResourceManager.GetString("_1050_HR_14_Napusti_WinLucy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_15_Povijest_azuriranja() As String
            Get
                Return ResourceManager.GetString("_1050_HR_15_Povijest_azuriranja", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_16_Privatnost() As String
            Get
                Return ResourceManager.GetString("_1050_HR_16_Privatnost", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_16_Privatnost2() As String
            Get
                Return ResourceManager.GetString("_1050_HR_16_Privatnost2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_17_Upravitelj_datoteka() As String
            Get
                Return ResourceManager.GetString("_1050_HR_17_Upravitelj_datoteka", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_18_Skype() As String
            Get
                Return ResourceManager.GetString("_1050_HR_18_Skype", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_19_PrivacyFeltre() As String
            Get
                Return ResourceManager.GetString("_1050_HR_19_PrivacyFeltre", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_20_Reproduktor_DAISY_knjiga() As String
            Get
                Return ResourceManager.GetString("_1050_HR_20_Reproduktor_DAISY_knjiga", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_21_Lista_discussione_su_WinLucy() As String
            Get
                Return ResourceManager.GetString("_1050_HR_21_Lista_discussione_su_WinLucy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_22_Briscola() As String
            Get
                Return ResourceManager.GetString("_1050_HR_22_Briscola", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_23_CILP_Feltre() As String
            Get
                Return ResourceManager.GetString("_1050_HR_23_CILP_Feltre", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_24_Libro_Parlato_UIC() As String
            Get
                Return ResourceManager.GetString("_1050_HR_24_Libro_Parlato_UIC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_25_Telebook_Cavazza() As String
            Get
                Return ResourceManager.GetString("_1050_HR_25_Telebook_Cavazza", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_26_NewsLetter_WinLucy() As String
            Get
                Return ResourceManager.GetString("_1050_HR_26_NewsLetter_WinLucy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1050_HR_27_Text_books() As String
            Get
                Return ResourceManager.GetString("_1050_HR_27_Text_books", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1051() As String
            Get
                Return ResourceManager.GetString("_1051", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1052() As String
            Get
                Return ResourceManager.GetString("_1052", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1053() As String
            Get
                Return ResourceManager.GetString("_1053", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1054() As String
            Get
                Return ResourceManager.GetString("_1054", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1055() As String
            Get
                Return ResourceManager.GetString("_1055", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1056() As String
            Get
                Return ResourceManager.GetString("_1056", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1057() As String
            Get
                Return ResourceManager.GetString("_1057", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1058() As String
            Get
                Return ResourceManager.GetString("_1058", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1059() As String
            Get
                Return ResourceManager.GetString("_1059", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1060() As String
            Get
                Return ResourceManager.GetString("_1060", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1061() As String
            Get
                Return ResourceManager.GetString("_1061", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1062() As String
            Get
                Return ResourceManager.GetString("_1062", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1063() As String
            Get
                Return ResourceManager.GetString("_1063", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1064() As String
            Get
                Return ResourceManager.GetString("_1064", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1065() As String
            Get
                Return ResourceManager.GetString("_1065", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1066() As String
            Get
                Return ResourceManager.GetString("_1066", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1067() As String
            Get
                Return ResourceManager.GetString("_1067", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1068() As String
            Get
                Return ResourceManager.GetString("_1068", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1069() As String
            Get
                Return ResourceManager.GetString("_1069", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1070() As String
            Get
                Return ResourceManager.GetString("_1070", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1071() As String
            Get
                Return ResourceManager.GetString("_1071", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1072() As String
            Get
                Return ResourceManager.GetString("_1072", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1073() As String
            Get
                Return ResourceManager.GetString("_1073", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1074() As String
            Get
                Return ResourceManager.GetString("_1074", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1075() As String
            Get
                Return ResourceManager.GetString("_1075", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1076() As String
            Get
                Return ResourceManager.GetString("_1076", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1077() As String
            Get
                Return ResourceManager.GetString("_1077", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1078() As String
            Get
                Return ResourceManager.GetString("_1078", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1079() As String
            Get
                Return ResourceManager.GetString("_1079", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1080() As String
            Get
                Return ResourceManager.GetString("_1080", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1081() As String
            Get
                Return ResourceManager.GetString("_1081", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1082() As String
            Get
                Return ResourceManager.GetString("_1082", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1083() As String
            Get
                Return ResourceManager.GetString("_1083", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1084() As String
            Get
                Return ResourceManager.GetString("_1084", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1085() As String
            Get
                Return ResourceManager.GetString("_1085", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1086() As String
            Get
                Return ResourceManager.GetString("_1086", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1087() As String
            Get
                Return ResourceManager.GetString("_1087", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1088() As String
            Get
                Return ResourceManager.GetString("_1088", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1089() As String
            Get
                Return ResourceManager.GetString("_1089", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1090() As String
            Get
                Return ResourceManager.GetString("_1090", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1091() As String
            Get
                Return ResourceManager.GetString("_1091", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1092() As String
            Get
                Return ResourceManager.GetString("_1092", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1093() As String
            Get
                Return ResourceManager.GetString("_1093", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1094() As String
            Get
                Return ResourceManager.GetString("_1094", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1095() As String
            Get
                Return ResourceManager.GetString("_1095", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1096() As String
            Get
                Return ResourceManager.GetString("_1096", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1097() As String
            Get
                Return ResourceManager.GetString("_1097", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1098() As String
            Get
                Return ResourceManager.GetString("_1098", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1099() As String
            Get
                Return ResourceManager.GetString("_1099", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1100() As String
            Get
                Return ResourceManager.GetString("_1100", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1101() As String
            Get
                Return ResourceManager.GetString("_1101", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1102() As String
            Get
                Return ResourceManager.GetString("_1102", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1103() As String
            Get
                Return ResourceManager.GetString("_1103", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1104() As String
            Get
                Return ResourceManager.GetString("_1104", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1105() As String
            Get
                Return ResourceManager.GetString("_1105", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1106() As String
            Get
                Return ResourceManager.GetString("_1106", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1107() As String
            Get
                Return ResourceManager.GetString("_1107", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1108() As String
            Get
                Return ResourceManager.GetString("_1108", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1109() As String
            Get
                Return ResourceManager.GetString("_1109", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1110() As String
            Get
                Return ResourceManager.GetString("_1110", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1111() As String
            Get
                Return ResourceManager.GetString("_1111", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1112() As String
            Get
                Return ResourceManager.GetString("_1112", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1113() As String
            Get
                Return ResourceManager.GetString("_1113", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1114() As String
            Get
                Return ResourceManager.GetString("_1114", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1115() As String
            Get
                Return ResourceManager.GetString("_1115", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1116() As String
            Get
                Return ResourceManager.GetString("_1116", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1117() As String
            Get
                Return ResourceManager.GetString("_1117", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1118() As String
            Get
                Return ResourceManager.GetString("_1118", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1119() As String
            Get
                Return ResourceManager.GetString("_1119", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1120() As String
            Get
                Return ResourceManager.GetString("_1120", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1121() As String
            Get
                Return ResourceManager.GetString("_1121", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1122() As String
            Get
                Return ResourceManager.GetString("_1122", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1123() As String
            Get
                Return ResourceManager.GetString("_1123", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1124() As String
            Get
                Return ResourceManager.GetString("_1124", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1125() As String
            Get
                Return ResourceManager.GetString("_1125", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1126() As String
            Get
                Return ResourceManager.GetString("_1126", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1127() As String
            Get
                Return ResourceManager.GetString("_1127", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1128() As String
            Get
                Return ResourceManager.GetString("_1128", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1129() As String
            Get
                Return ResourceManager.GetString("_1129", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1130() As String
            Get
                Return ResourceManager.GetString("_1130", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1131() As String
            Get
                Return ResourceManager.GetString("_1131", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1132() As String
            Get
                Return ResourceManager.GetString("_1132", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1133() As String
            Get
                Return ResourceManager.GetString("_1133", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1134() As String
            Get
                Return ResourceManager.GetString("_1134", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1135() As String
            Get
                Return ResourceManager.GetString("_1135", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1136() As String
            Get
                Return ResourceManager.GetString("_1136", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1137() As String
            Get
                Return ResourceManager.GetString("_1137", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1138() As String
            Get
                Return ResourceManager.GetString("_1138", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1139() As String
            Get
                Return ResourceManager.GetString("_1139", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1140() As String
            Get
                Return ResourceManager.GetString("_1140", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1141() As String
            Get
                Return ResourceManager.GetString("_1141", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1142() As String
            Get
                Return ResourceManager.GetString("_1142", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1143() As String
            Get
                Return ResourceManager.GetString("_1143", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1144() As String
            Get
                Return ResourceManager.GetString("_1144", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1145() As String
            Get
                Return ResourceManager.GetString("_1145", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1146() As String
            Get
                Return ResourceManager.GetString("_1146", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1147() As String
            Get
                Return ResourceManager.GetString("_1147", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1148() As String
            Get
                Return ResourceManager.GetString("_1148", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1149() As String
            Get
                Return ResourceManager.GetString("_1149", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1150() As String
            Get
                Return ResourceManager.GetString("_1150", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1151() As String
            Get
                Return ResourceManager.GetString("_1151", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1152() As String
            Get
                Return ResourceManager.GetString("_1152", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1153() As String
            Get
                Return ResourceManager.GetString("_1153", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1154() As String
            Get
                Return ResourceManager.GetString("_1154", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1155() As String
            Get
                Return ResourceManager.GetString("_1155", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1156() As String
            Get
                Return ResourceManager.GetString("_1156", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1157() As String
            Get
                Return ResourceManager.GetString("_1157", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1158() As String
            Get
                Return ResourceManager.GetString("_1158", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1159() As String
            Get
                Return ResourceManager.GetString("_1159", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1160() As String
            Get
                Return ResourceManager.GetString("_1160", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1161() As String
            Get
                Return ResourceManager.GetString("_1161", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1162() As String
            Get
                Return ResourceManager.GetString("_1162", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1163() As String
            Get
                Return ResourceManager.GetString("_1163", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1164() As String
            Get
                Return ResourceManager.GetString("_1164", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1165() As String
            Get
                Return ResourceManager.GetString("_1165", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1166() As String
            Get
                Return ResourceManager.GetString("_1166", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1167() As String
            Get
                Return ResourceManager.GetString("_1167", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1168() As String
            Get
                Return ResourceManager.GetString("_1168", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1169() As String
            Get
                Return ResourceManager.GetString("_1169", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1170() As String
            Get
                Return ResourceManager.GetString("_1170", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1171() As String
            Get
                Return ResourceManager.GetString("_1171", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1172() As String
            Get
                Return ResourceManager.GetString("_1172", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1173() As String
            Get
                Return ResourceManager.GetString("_1173", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1174() As String
            Get
                Return ResourceManager.GetString("_1174", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1175() As String
            Get
                Return ResourceManager.GetString("_1175", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1176() As String
            Get
                Return ResourceManager.GetString("_1176", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1177() As String
            Get
                Return ResourceManager.GetString("_1177", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1178() As String
            Get
                Return ResourceManager.GetString("_1178", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1179() As String
            Get
                Return ResourceManager.GetString("_1179", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1180() As String
            Get
                Return ResourceManager.GetString("_1180", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1181() As String
            Get
                Return ResourceManager.GetString("_1181", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1182() As String
            Get
                Return ResourceManager.GetString("_1182", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1183() As String
            Get
                Return ResourceManager.GetString("_1183", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1184() As String
            Get
                Return ResourceManager.GetString("_1184", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1185() As String
            Get
                Return ResourceManager.GetString("_1185", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1186() As String
            Get
                Return ResourceManager.GetString("_1186", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
