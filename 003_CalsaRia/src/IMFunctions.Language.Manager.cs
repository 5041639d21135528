/*
 * Builds a Dutch string table keyed by integer ID, saves it next to the executable as an XML data
 * file plus a separate XSD schema, and looks strings up by ID from such a file pair. The
 * constructor only picks the base file path from the chosen language. Nothing is read until the
 * first GetID call, which loads the schema and the data into a DataTable kept for the life of the
 * instance. CreateNewLanguageFile works on its own: called with "dutch", it writes the dutch.xml
 * and dutch.xsd pair that an instance built for Dutch later reads.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.Windows.Forms;

namespace CalsaRia
{
    public class IMLanguages
    {
        /// <summary>
        /// Full path of the language files without an extension; the constructor sets it to the
        /// startup folder plus a lowercase language name, and GetID appends ".xsd" and ".xml" to
        /// it.
        /// </summary>
        private String mLangFile = "";
        /// <summary>
        /// Cache of the loaded strings, null until the first GetID call; after that the same table
        /// answers every lookup, so later edits to the files on disk are not seen by this instance.
        /// </summary>
        DataTable mMyCurrentLanguage = null;

        /// <summary>
        /// Writes a new string table to the startup folder as NewLanguage.xml and NewLanguage.xsd,
        /// overwriting any files of those names. NewLanguage is used exactly as given, so it must
        /// equal the lowercase name the constructor appends for the files to be found, and every
        /// entry is written in Dutch whatever NewLanguage says.
        /// </summary>
        public void CreateNewLanguageFile( String NewLanguage)
        {
            // The table name and the four typed columns form the schema written to the .xsd, which
            // GetID reads back before the data.
            DataTable dtbl = new DataTable("Language");
            dtbl.Columns.Add("ID", typeof(Int32));
            dtbl.Columns.Add("VALUE", typeof(String));
            dtbl.Columns.Add("INFO", typeof(String));
            dtbl.Columns.Add("LNKTAG", typeof(String));

            //ID  VALUE  INFO

            dtbl.Rows.Add(1, "Mivinix SE Facebook Chat", "lbl_title");
            // Each row supplies three values for four columns, so LNKTAG stays DBNull in every
            // row; INFO holds a key naming where the text is used, but lookups match only on ID.
            dtbl.Rows.Add(2, "Aanmelden", "btn_login");
            dtbl.Rows.Add(3, "Gratis Versie - NIET BEVEILIGDE CHAT", "lbl_version");

            dtbl.Rows.Add(4, "Licentie altijd gratis", "lbl_lic_isfree");
            dtbl.Rows.Add(5, "Licentie", "btn_license");
            dtbl.Rows.Add(6, "Gratis Licentie actief - Geen veilige chat sessies mogelijk!", "free_balloon");
            
            dtbl.Rows.Add(7, "Dit is de eerste maal dat u 'Mivinix SE Facebook' start, u kunt nu reeds gebruik maken van gratis niet beveiligde chat sessies.\nVeilig chatten is pas mogelijk met een persoonlijk betaalde licentie en/of city-licentie.", "msg_first_time");

            dtbl.Rows.Add(8, "Uw personal license verliep op ", "lic_expired_part1");
            dtbl.Rows.Add(9, ", u dient een nieuwe code te activeren.!", "lic_expired_part2");
            dtbl.Rows.Add(10, " voor Kids-Id/eID is verlopen, u dient een nieuwe code te activeren.!", "lic_expired_part2_kids");

            dtbl.Rows.Add(11, "Encryption Beveliging actief", "lbl_version_type2");
            dtbl.Rows.Add(12, "Encryption actief - Veilige chat sessies mogelijk!", "type2_balloon");
            dtbl.Rows.Add(13, "Encryption voor eId(-18)/ KIDS-ID Beveliging actief", "lbl_version_type3");
            dtbl.Rows.Add(14, "Kids Encryption actief - Veilige chat sessies mogelijk voor eID(-18)/KidsId gebruikers!", "type3_balloon");
            dtbl.Rows.Add(15, "City Encryption voor eId(-18)/ KIDS-ID Beveliging actief", "lbl_version_type4");
            dtbl.Rows.Add(16, "Kids Encryption actief - Veilige chat sessies mogelijk voor eID(-18)/KidsId gebruikers!", "type4_balloon");

            dtbl.Rows.Add(17, "Licentie geldig tot ", "lbl_lic_allowed_todate");
            dtbl.Rows.Add(18, "Licentie altijd geldig", "lbl_lic_never_expired");
            dtbl.Rows.Add(19, "Licentie gelijk aan stads-licentie", "lbl_same_as_citylic");

            dtbl.Rows.Add(20, "Het configuratiebestand werd niet gevonden, controleer uw installatie.", "lbl_configfile_notfound");

            dtbl.Rows.Add(21, "Zoeken naar e-ID Hard/Software ...", "ballon_check_for_eID");
            dtbl.Rows.Add(22, "Bezig met het uitlezen van e-id/kids-id kaart ...", "balloon_readouteid");
            dtbl.Rows.Add(23, "E-ID Reader niet gevonden.", "balloon_notfound_eIDreader");
            dtbl.Rows.Add(24, "Mivinix SE Chat zal afgesloten worden.", "balloon_closed");
            dtbl.Rows.Add(25, "Uw stad heeft geen gratis licentie voor dit product, u dient een persoonlijke licentie te gebruiken. Bezoek kids-id.chatvendor.example voor meer informatie.", "msg_city_lic");
            dtbl.Rows.Add(26, "U dient eerst de belgium eID software te installeren, klik op 'ok' om de installatie te starten.", "msg_needtoinstallbeid");

            dtbl.Rows.Add(27, "Anum eID Interface", "lbl_Interfac");
            dtbl.Rows.Add(28, "Fout bij het inlezen van een eID kaart, niet alle data is beschikbaar! \r\n U dient het programma te herstarten. \r\n Detail : ", "msg_error_readingitems");
            dtbl.Rows.Add(29, "eID of Kids eID niet meer aanwezig, dit programma zal afgesloten worden.", "msg_error_nocard_inserted");
            dtbl.Rows.Add(30, "Bezig met ophalen van uw profiel id ...", "lbl_get_profile_id");

            dtbl.Rows.Add(31, "Verbonden met Facebook ...", "balloon_conected");
            dtbl.Rows.Add(32, "Er kon geen vebinding gemaakt worden na enkele pogingen, reden kan even een timeout zijn van de facebook server.\r\nMocht het probleem lange tijd aanhouden dan dient u het login en wachtwoorde te controleren!\r\nOpgelet, Login = Facebook profielnaam niet uw e-mail adres.", "msg_couldnotconnect");

            dtbl.Rows.Add(33, "Toon", "mnu_show");
            dtbl.Rows.Add(34, "Verberg", "mnu_hide");
            dtbl.Rows.Add(35, "Info", "mnu_info");
            dtbl.Rows.Add(36, "Afsluiten", "mnu_close");
            dtbl.Rows.Add(37, "Licentie - Beheerder", "mnu_lic_manager");
            dtbl.Rows.Add(38, "Support Helpdesk", "mnu_support");
            dtbl.Rows.Add(39, "Chat Historiek", "mnu_chat_history");
            dtbl.Rows.Add(40, "Mivinix SE Chat (ingeladen)", "mnu_loaded");
            dtbl.Rows.Add(41, "Selnetra Software - Mivinix SE Chat", "tooltip");

            dtbl.Rows.Add(42, "Opgelet! Er is nog geen beheerderswachtwoord ingesteld, gelieve dit zeker te doen.\nHet is belangrijk dat niet iedereen de chat historiek kan inlezen.", "msg_nomanagerpw");
            dtbl.Rows.Add(43, "Beheerderswachtwoord", "lbl_admin_pw");
            dtbl.Rows.Add(44, "Wachtwoord :", "lbl_pw");
            dtbl.Rows.Add(45, "Wachtwoord onjuist, geen toegang.", "msg_pw_notcorrect");
            dtbl.Rows.Add(46, "Opgelet! Er is nog geen beheerderswachtwoord ingesteld, gelieve dit zeker te doen.\nHet is belangrijk dat niet iedereen de licentie(s) kan aanpassen.", "msg_no_right_forlic");

            dtbl.Rows.Add(47, "Instellingen zijn aangepast, wij raden aan het programma te herstarten.", "msg_settings_changed");
            dtbl.Rows.Add(48, "Bevestig nogmaals Wachtwoord :", "pw_again");
            dtbl.Rows.Add(49, "Wachtwoord komt niet overeen met het opgegeven wachtwoord, wachtwoord werd niet opgeslagen.", "pw_not_same");
            dtbl.Rows.Add(50, "Wachtwoord werd opgeslagen", "pw_saved");
            dtbl.Rows.Add(51, "Keuze van licentie werd opgeslagen.\nKlik op 'OK' om het programma sluiten en de keuze van activatie te gebruiken.", "lic_change_saved");
            dtbl.Rows.Add(52, "Fout bij het toekennen van de licentie.", "lbl_error_lictoadd");
            dtbl.Rows.Add(53, "Geef uw licentie code op :", "lbl_enter_code");
            dtbl.Rows.Add(54, "Licentie code :", "lbl_liccode");
            dtbl.Rows.Add(55, "Ongeldige code, controleer uw ingave.", "lbl_lic_incorrect");
            dtbl.Rows.Add(56, "Licentie code werd niet gevonden of verbinding met de server is mislukt.", "lbl_lic_notfound");
            dtbl.Rows.Add(57, "Uw licentie code is reeds 3 maal geactiveerd, u dient een extra licentie code aan te kopen.", "lbl_max_reg");

            dtbl.Rows.Add(58, "Verificatie van de licentiecode is mislukt.", "lbl_verif_lic_err");
            dtbl.Rows.Add(59, "U heeft reeds een bestaande licentie, deze overschrijven door een nieuwe activatie ?", "lbl_overwrite_lic");
            dtbl.Rows.Add(60, "De opgegeven licentiecode is correct en is geldig tot en met ", "lbl_correct_and_valid_until");
            dtbl.Rows.Add(61, ",u beschikt over een Personal Encryption\nKlik op 'OK' om het programma sluiten en de nieuwe activatie te gebruiken.", "lbl_type2_can be used");
            dtbl.Rows.Add(62, " ,u beschikt over een Personal Encryption voor eId-18 en Kids-ID\nKlik op 'OK' om het programma sluiten en de nieuwe activatie te gebruiken.", "lbl_type3_can_be_used");

            dtbl.Rows.Add(63, "Product kon niet geactiveerd worden, probeer later opnieuw!", "msg_cannotbeactivated");
            dtbl.Rows.Add(64, "Lengte van de code ongeldig", "lbl_length_incorrect");


            dtbl.Rows.Add(65, "OK", "cmd_ok");
            dtbl.Rows.Add(66, "Annuleren", "cmd_cancel");


            dtbl.Rows.Add(67, "Instellingen kunnen pas aangepast worden alvorens men heeft ingelogd.", "cmd_change_settings_not");
            dtbl.Rows.Add(68, "Verbonden", "lbl_connected");
            dtbl.Rows.Add(69, "Bezig met aanmelden op het FB-Netwerk ", "lbl_connecting_to");
            dtbl.Rows.Add(70, "Login mislukt", "lbl_con_failed");


            dtbl.Rows.Add(71, "Uw chat vriendje heeft geen veilige verbinding en gebruikt niet de veilige Mivinix SE voor e-Kids, ze worden vriendelijk verzocht om deze versie te gebruiken.", "No_Correct_version");
            dtbl.Rows.Add(72, "Ik", "lbl_me");
            dtbl.Rows.Add(73, "Verstuur", "cmd_send");

            dtbl.Rows.Add(74, "Mivinix SE Facebook Chat - Encryption", "MailSource");
            dtbl.Rows.Add(75, "Ik bescherm mijn privacy met Mivinix SE Chat producten", "MailUsingFor");
            dtbl.Rows.Add(76, "Download Informatie op http://www.chatvendor.example/", "mailDownloadSoftware");

            dtbl.Rows.Add(77, "als huidige licentie gebruiken ?", "lbl_use_this");
            dtbl.Rows.Add(78, "Het opgegeven wachtwoord voldoet niet aan het minimum van 6 karakters", "pw_validating");
            dtbl.Rows.Add(79, "Instellen", "lbl_setting");

            dtbl.Rows.Add(80, "Beheerder", "TAB_ADMIN");
            dtbl.Rows.Add(81, "Taal", "TAB_LANGUAGE");
            dtbl.Rows.Add(82, "Licentie", "TAB_LICENSE");
            dtbl.Rows.Add(83, "Instellingen", "TAB_SETTINGS");

            dtbl.Rows.Add(84, "Te gebruiken licentie :", "lbl_license_settings");
            dtbl.Rows.Add(85, "Nieuwe licentie toevoegen :", "labalcontrol2_lic_settings");
            dtbl.Rows.Add(86, "Bevestig", "cmd_set_asdefault_lic_settings");
            dtbl.Rows.Add(87, "Toevoegen", "cmd_add_lic_settings");
            dtbl.Rows.Add(88, "Beheerderswachtwoord  :", "labelcontrol1_lic_settings");
            dtbl.Rows.Add(89, "Opslaan", "simplebutton1_lic_settings");
            dtbl.Rows.Add(90, "Online/Ofline notificatie weergeven.", "allow_auto_lic_settings");
            dtbl.Rows.Add(91, "Toestaan om foutenlogboek te versutren naar Selnetra Software (Aanbevolen bij problemen)", "allow_error_send_lic_settings");
            dtbl.Rows.Add(92,"&Bewaar Instellingen", "cmd_save_settings_lic_settings");
            dtbl.Rows.Add(93, "Mivinix SE Chat Instellingen en Licentie", "title_lic_settings");
            dtbl.Rows.Add(94, "Sluiten", "cmdclose_settings");

            dtbl.Rows.Add(95, "Te gebruiken taal :", "lbl_taal_settings");
            dtbl.Rows.Add(96, "Bevestig", "cmd_set_taal_settings");
            dtbl.Rows.Add(97, "als nieuwe taal instellen ?", "msg_change_taal");

            // IDs 1000 to 1003 stand apart from the sequential caption IDs and are added in the
            // middle of the list; row order does not matter because GetID filters on ID, not
            // position.
            dtbl.Rows.Add(1000, "Nederlands", "dutch=1");
            dtbl.Rows.Add(1001, "English", "english=2");
            dtbl.Rows.Add(1002, "Français", "french=3");
            dtbl.Rows.Add(1003, "Deutsch", "german=4");
            dtbl.Rows.Add(98, "Keuze van taal werd opgeslagen.\nU dient het programma te herstarten om de taal te activeren.", "lic_change_taal_saved");

            dtbl.Rows.Add(99, "Fout bij het toekennen van de taal.", "lbl_error_taal");
            // Captions FrmLicense reads beyond the IDs above.
            dtbl.Rows.Add(100, "Vergrendel chatten op www.facebook.com webpagina. (Via Mivinix SE FB Chat Disabler)", "lbl_check_webchat_disable");
            dtbl.Rows.Add(107, "&Verwijder wachtwoord", "cmd_remove_pw");
            dtbl.Rows.Add(121, "Licentie kopen", "cmd_buy_lic");

            // The data and the schema go to separate files, and both must sit side by side for
            // GetID to load the table.
            dtbl.WriteXml(Application.StartupPath + "\\" + NewLanguage + ".xml");
            dtbl.WriteXmlSchema(Application.StartupPath + "\\" + NewLanguage + ".xsd");
        }
        #region "Traditional Funcs"
        /// <summary>
        /// Returns the VALUE text of the row whose ID equals UsedID, or an empty string when no row
        /// matches; for example GetID(17) filters with "ID=17" and returns that row's caption,
        /// while GetID(500) finds no row and returns "". A missing or unreadable file raises an
        /// exception from ReadXmlSchema or ReadXml on the first call rather than yielding an empty
        /// result.
        /// </summary>
        public String GetID(int UsedID)
        {
            if (mMyCurrentLanguage == null)
            {
                if (this.mLangFile != null)
                {
                    mMyCurrentLanguage = new DataTable();
                    // The schema is read first so that the table already has its columns and
                    // types, with ID as Int32, when ReadXml adds the rows.
                    mMyCurrentLanguage.ReadXmlSchema(mLangFile + ".xsd");
                    mMyCurrentLanguage.ReadXml(mLangFile + ".xml");
                }
                else
                {
                    return "";
                }
            }
            // UsedID is an int, so the filter text is always a plain numeric comparison against
            // the ID column.
            string sFilter = "ID=" + UsedID.ToString();

            DataRow[] FoundRows = this.mMyCurrentLanguage.Select(sFilter);

            if (FoundRows == null || FoundRows.Length == 0)
            {
                return "";
            }
            else
            {
                // IDs are unique in the table CreateNewLanguageFile writes, so the first match is
                // the only one; DataRow column lookup falls back to a case-insensitive match, so
                // "Value" finds the VALUE column.
                return FoundRows[0]["Value"].ToString();
            }
        }
        #endregion
        /// <summary>
        /// Only sets mLangFile; any enum value other than the four listed falls back to the English
        /// file name. Nothing is checked or loaded here, so a missing file first shows up when
        /// GetID is called.
        /// </summary>
        public IMLanguages(IM_Languages LanguageToUse)
        {
        #region "Select Language"
            mLangFile = Application.StartupPath + "\\";
            switch (LanguageToUse)
            {
                case IM_Languages.Dutch:
                    Console.WriteLine("Nederlands");
                    mLangFile += "dutch";
                    break;
                case IM_Languages.English:
                    Console.WriteLine("English");
                    mLangFile += "english";
                    break;
                case IM_Languages.French:
                    Console.WriteLine("French");
                    mLangFile += "french";
                    break;
                case IM_Languages.German:
                    Console.WriteLine("German");
                    mLangFile += "german";
                    break;
                default:
                    Console.WriteLine("Default : English");
                    mLangFile += "english";
                    break;
            }
            Debug.WriteLine(mLangFile);
        #endregion
        }
    }
}
