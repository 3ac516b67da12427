namespace Resources {


    /// <summary>
    ///   Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    /// </summary>
    // Diese Klasse wurde von der StronglyTypedResourceBuilder automatisch generiert
    // -Klasse über ein Tool wie ResGen oder Visual Studio automatisch generiert.
    // Um einen Member hinzuzufügen oder zu entfernen, bearbeiten Sie die ResX-Datei und führen Sie dann ResGen
    // mit der /str-Option erneut aus, oder Sie erstellen Ihr VS-Projekt neu.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public class res_1031_orig {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal res_1031_orig() {
        }
        
        /// <summary>
        ///   Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Resources.res_1031_orig", typeof(res_1031_orig).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        ///   Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Du bereits eine gültige Lizenz hast, ermittelt... ähnelt.
        /// </summary>
        public static string license_a_have_license_info {
            get {
                return ResourceManager.GetString("license_a_have_license_info", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenz testen ähnelt.
        /// </summary>
        public static string license_btn_activateLicense {
            get {
                return ResourceManager.GetString("license_btn_activateLicense", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenz deaktivieren ähnelt.
        /// </summary>
        public static string license_btn_deactivateLicense {
            get {
                return ResourceManager.GetString("license_btn_deactivateLicense", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bist du sicher? ähnelt.
        /// </summary>
        public static string license_div_dialog_confirm_text {
            get {
                return ResourceManager.GetString("license_div_dialog_confirm_text", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenz deaktivieren? ähnelt.
        /// </summary>
        public static string license_div_dialog_deactivate_body {
            get {
                return ResourceManager.GetString("license_div_dialog_deactivate_body", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenzen erwerben: ähnelt.
        /// </summary>
        public static string license_div_footer_buy {
            get {
                return ResourceManager.GetString("license_div_footer_buy", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PBX verlagern, um den neuen Service zu verwenden! ähnelt.
        /// </summary>
        public static string license_div_footer_terminate {
            get {
                return ResourceManager.GetString("license_div_footer_terminate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenzen testen äh... dieses Telefon ähnelt.
        /// </summary>
        public static string license_div_have_license_text {
            get {
                return ResourceManager.GetString("license_div_have_license_text", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ohne aktuelle Lizenz laufen Sie im Demo-Modus ähnelt.
        /// </summary>
        public static string license_div_header_byline {
            get {
                return ResourceManager.GetString("license_div_header_byline", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Die Browser-basierte Version unserer Desktop-Software ist die ideale Telefon
        ///Ergänzung für Smartphones und Tablets. 
        ///
        ///Sollte für die Browser-basierte Version eine gültige Lizenz erworben werden, die für über alle Plattformen hinweg verwendet werden kann, 
        ///beenden Sie den Betrieb des Agenten auf Ihrer PBX.
        /// ähnelt.
        /// </summary>
        public static string license_div_header_text {
            get {
                return ResourceManager.GetString("license_div_header_text", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die App-Lizenz ähnelt.
        /// </summary>
        public static string license_div_header_title {
            get {
                return ResourceManager.GetString("license_div_header_title", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenziere bitte... ähnelt.
        /// </summary>
        public static string license_div_loading {
            get {
                return ResourceManager.GetString("license_div_loading", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Telefono benötigt Javascript zu arbeiten. Bitte aktivieren oder laden Sie ein Browser, andernfalls 
        ///der HTML-Oberfläche wird unsere App nicht funktionieren ähnelt.
        /// </summary>
        public static string license_div_noscript {
            get {
                return ResourceManager.GetString("license_div_noscript", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenz aktiv ähnelt.
        /// </summary>
        public static string license_div_page_license_form_activate {
            get {
                return ResourceManager.GetString("license_div_page_license_form_activate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zurück - Schaltfläche, drücken Sie hier ähnelt.
        /// </summary>
        public static string license_div_page_license_form_back_button {
            get {
                return ResourceManager.GetString("license_div_page_license_form_back_button", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die deaktivieren Sie Lizenz  ähnelt.
        /// </summary>
        public static string license_div_page_license_form_deactivate {
            get {
                return ResourceManager.GetString("license_div_page_license_form_deactivate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Aktivieren Sie Ihre Lizenz ähnelt.
        /// </summary>
        public static string license_div_page_license_form_header {
            get {
                return ResourceManager.GetString("license_div_page_license_form_header", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bitte geben Sie Ihre Kundennummer und Ihren Lizenzschlüssel ein. Sie die Kundennummer und 
        ///der Lizenzschlüssel bei dem Kauf der Lizenz finden. Nach erfolgreicher Aktivierung wird der Telefon-Agent in den normalen Betriebsmodus 
        ///wechseln. ähnelt.
        /// </summary>
        public static string license_div_page_license_form_text {
            get {
                return ResourceManager.GetString("license_div_page_license_form_text", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Die Testlizenz für diesen Browser kann nicht verlängert werden. Sollten Sie eine weitere Test-
        ///durchführen wollen, installieren Sie diese Software bitte in einem anderen Browser oder deaktivieren Sie die Cookies für die url/domain. ähnelt.
        /// </summary>
        public static string license_div_page_license_trial_deactivated_info {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_deactivated_info", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sie können die Probezeit nicht erneut beginnen. Wenn Sie weiterhin die App nutzen möchten, 
        ///kaufen Sie bitte eine Lizenz. ähnelt.
        /// </summary>
        public static string license_div_page_license_trial_expired_go_demo {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_expired_go_demo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kaufen Sie Ihre Lizenz hier ähnelt.
        /// </summary>
        public static string license_div_page_license_trial_expired_go_license_form {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_expired_go_license_form", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Dein Test ist abgelaufen. Um die App weiter zum Testen zu nutzen, geben Sie bitte Ihre 
        ///Lizenzdaten ein ähnelt.
        /// </summary>
        public static string license_div_page_license_trial_expired_info {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_expired_info", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zur Demo ähnelt.
        /// </summary>
        public static string license_div_page_license_trial_new_go_demo {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_new_go_demo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sie haben keine gültige Lizenz. Sie können jedoch die App für 30 Tage vollständig testen. Aktivieren 
        ///Sie hierzu bitte den Testmodus. ähnelt.
        /// </summary>
        public static string license_div_page_license_trial_new_info {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_new_info", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Aktivieren Sie den Testmodus ähnelt.
        /// </summary>
        public static string license_div_page_license_trial_new_start {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_new_start", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zurück zu Demo-Modus ähnelt.
        /// </summary>
        public static string license_div_page_license_trial_not_expired_go_demo {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_not_expired_go_demo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sie haben keine gültige Lizenz. Sie können jedoch die App für 30 Tage vollständig testen. Aktivieren 
        ///Sie hierzu bitte den Testmodus. ähnelt.
        /// </summary>
        public static string license_div_page_license_trial_not_expired_info {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_not_expired_info", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Starten Sie den Testmodus ähnelt.
        /// </summary>
        public static string license_div_page_license_trial_not_expired_start {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_not_expired_start", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PBX Das Telefon startet ähnelt.
        /// </summary>
        public static string license_div_phone_starts {
            get {
                return ResourceManager.GetString("license_div_phone_starts", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Telefon ohne passende Lizenz existiert nicht ähnelt.
        /// </summary>
        public static string license_ENUMSTR_001 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_001", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Aktionen nicht gefunden ähnelt.
        /// </summary>
        public static string license_ENUMSTR_1001 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1001", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Aktion fehlgeschlagen ähnelt.
        /// </summary>
        public static string license_ENUMSTR_1005 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1005", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Datenbank von Aktion nicht erreichbar ähnelt.
        /// </summary>
        public static string license_ENUMSTR_1009 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1009", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Asterisk-Server von Aktion nicht erreichbar ähnelt.
        /// </summary>
        public static string license_ENUMSTR_1011 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1011", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Asterisk-Phone/Ressource von Aktion nicht erreichbar ähnelt.
        /// </summary>
        public static string license_ENUMSTR_1013 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1013", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Aktion nicht von diesem Standort ähnelt.
        /// </summary>
        public static string license_ENUMSTR_1015 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1015", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Aktion in diesem Kontext nicht erlaubt ähnelt.
        /// </summary>
        public static string license_ENUMSTR_1017 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1017", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Telefon nicht gefunden ähnelt.
        /// </summary>
        public static string license_ENUMSTR_1021 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1021", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Telefon von dieser Session nicht zugreifbar ähnelt.
        /// </summary>
        public static string license_ENUMSTR_1023 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1023", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Telefon zu ersetzen, überschreiben, entfernen, oder löschen ähnelt.
        /// </summary>
        public static string license_ENUMSTR_1025 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1025", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Aktion in Unbekannt ähnelt.
        /// </summary>
        public static string license_ENUMSTR_1031 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1031", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Telefon vom falschen Modell ähnelt.
        /// </summary>
        public static string license_ENUMSTR_2021 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2021", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Telefon mit unbeständigen Daten ähnelt.
        /// </summary>
        public static string license_ENUMSTR_2023 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2023", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wechsel von Telefon nicht erlaubt ähnelt.
        /// </summary>
        public static string license_ENUMSTR_2025 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2025", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Verbindung nicht erlaubt ähnelt.
        /// </summary>
        public static string license_ENUMSTR_2151 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2151", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Verbindung bereits hergestellt ähnelt.
        /// </summary>
        public static string license_ENUMSTR_2171 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2171", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Verbindung ist im Wartezustand ähnelt.
        /// </summary>
        public static string license_ENUMSTR_2173 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2173", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Telefonstatus nicht geändert ähnelt.
        /// </summary>
        public static string license_ENUMSTR_2277 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2277", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Telefon pausiert ähnelt.
        /// </summary>
        public static string license_ENUMSTR_2279 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2279", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Teilnahme am Anruf nicht möglich ähnelt.
        /// </summary>
        public static string license_ENUMSTR_2281 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2281", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wartend auf Antwort ähnelt.
        /// </summary>
        public static string license_ENUMSTR_2307 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2307", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ziel ist besetzt ähnelt.
        /// </summary>
        public static string license_ENUMSTR_2309 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2309", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ziel ist nicht erreichbar ähnelt.
        /// </summary>
        public static string license_ENUMSTR_2313 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2313", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenz nicht gefunden ähnelt.
        /// </summary>
        public static string license_ENUMSTR_3031 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_3031", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenz ungültig ähnelt.
        /// </summary>
        public static string license_ENUMSTR_3032 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_3032", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenz bereits registriert ähnelt.
        /// </summary>
        public static string license_ENUMSTR_3041 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_3041", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Telefoneintragsnzahl der Lizenz ausgereizt ähnelt.
        /// </summary>
        public static string license_ENUMSTR_3051 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_3051", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenz ist abgelaufen ähnelt.
        /// </summary>
        public static string license_ENUMSTR_3061 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_3061", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenzserver dezitiert nicht erreichbar ähnelt.
        /// </summary>
        public static string license_ENUMSTR_4011 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_4011", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenz allgemein in Frage gestellt ähnelt.
        /// </summary>
        public static string license_ENUMSTR_5001 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_5001", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Totaler Fehler des Servers, Server nicht erreichbar ähnelt.
        /// </summary>
        public static string license_ENUMSTR_9001 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_9001", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Letzte Aktion nicht erfolgreich abgeschlossen ähnelt.
        /// </summary>
        public static string license_ENUMSTR_9003 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_9003", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Datenbank nicht erreichbar. ähnelt.
        /// </summary>
        public static string license_ENUMSTR_9005 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_9005", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Authentifikation fehlgeschlagen ähnelt.
        /// </summary>
        public static string license_ENUMSTR_9201 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_9201", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Session abgelaufen ähnelt.
        /// </summary>
        public static string license_ENUMSTR_9203 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_9203", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Verwendung von API direkt ist nicht erlaubt ähnelt.
        /// </summary>
        public static string license_ENUMSTR_9501 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_9501", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Unbekannter Fehler ähnelt.
        /// </summary>
        public static string license_ENUMSTR_9999 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_9999", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Legen Sie Ihre Lizenzteile am 1. April Tag-Activation Schlüssel ähnelt.
        /// </summary>
        public static string license_git_PotentialActivationKeys_hint {
            get {
                return ResourceManager.GetString("license_git_PotentialActivationKeys_hint", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Diesen Link speichern. ähnelt.
        /// </summary>
        public static string license_git_PotentialActivationKeys_link {
            get {
                return ResourceManager.GetString("license_git_PotentialActivationKeys_link", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kundennummer ähnelt.
        /// </summary>
        public static string license_lbl_customerNumber {
            get {
                return ResourceManager.GetString("license_lbl_customerNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenzschlüssel ähnelt.
        /// </summary>
        public static string license_lbl_licenseKey {
            get {
                return ResourceManager.GetString("license_lbl_licenseKey", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Folgende Lizenzen verfügbar ähnelt.
        /// </summary>
        public static string license_lbl_summary_cnt_available {
            get {
                return ResourceManager.GetString("license_lbl_summary_cnt_available", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kunden erworbenen Lizenzen ähnelt.
        /// </summary>
        public static string license_lbl_summary_cnt_licenseCounter {
            get {
                return ResourceManager.GetString("license_lbl_summary_cnt_licenseCounter", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Telefonen verwendet von Kunden ähnelt.
        /// </summary>
        public static string license_lbl_summary_cnt_registeredPhones {
            get {
                return ResourceManager.GetString("license_lbl_summary_cnt_registeredPhones", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zurück ähnelt.
        /// </summary>
        public static string license_lit_back {
            get {
                return ResourceManager.GetString("license_lit_back", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Aktuell fügt hier keine Lizenzen wurden registiert ähnelt.
        /// </summary>
        public static string license_lit_close_licenses_list {
            get {
                return ResourceManager.GetString("license_lit_close_licenses_list", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Nein, dieses Jahr nicht ähnelt.
        /// </summary>
        public static string license_lit_dialog_deactivate_cancel {
            get {
                return ResourceManager.GetString("license_lit_dialog_deactivate_cancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Weiter, deaktivieren ähnelt.
        /// </summary>
        public static string license_lit_dialog_deactivate_confirm {
            get {
                return ResourceManager.GetString("license_lit_dialog_deactivate_confirm", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenz aktivieren ähnelt.
        /// </summary>
        public static string license_lnk_gotoActivateLicense {
            get {
                return ResourceManager.GetString("license_lnk_gotoActivateLicense", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Starten Sie den Testmodus ähnelt.
        /// </summary>
        public static string license_lnk_gotoActivateTrial {
            get {
                return ResourceManager.GetString("license_lnk_gotoActivateTrial", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenz aktivieren? ähnelt.
        /// </summary>
        public static string license_lnk_infoActivateLicense {
            get {
                return ResourceManager.GetString("license_lnk_infoActivateLicense", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Demo-Modus starten ähnelt.
        /// </summary>
        public static string license_lnk_startInDemoMode {
            get {
                return ResourceManager.GetString("license_lnk_startInDemoMode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Das Telefon wird mit der Lizenz {1} (gespeichert von {0}) aktivieren. ähnelt.
        /// </summary>
        public static string license_pa_activation {
            get {
                return ResourceManager.GetString("license_pa_activation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Das Telefon wird deaktiviert ähnelt.
        /// </summary>
        public static string license_pa_deactivation {
            get {
                return ResourceManager.GetString("license_pa_deactivation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die ursprünglich gewählt - im Demo-Modus starten ähnelt.
        /// </summary>
        public static string license_pa_startingInDemoMode {
            get {
                return ResourceManager.GetString("license_pa_startingInDemoMode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Das Telefon wird mit temporären Test-Lizenz {0} aktivieren. ähnelt.
        /// </summary>
        public static string license_pa_trialActivation {
            get {
                return ResourceManager.GetString("license_pa_trialActivation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Telefon läuft zu alter Version, bitte installieren Sie die passende Version ähnelt.
        /// </summary>
        public static string license_plir_BadBrand {
            get {
                return ResourceManager.GetString("license_plir_BadBrand", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenz ist für falsches Agenten-Modell ähnelt.
        /// </summary>
        public static string license_plir_ERRORFormat {
            get {
                return ResourceManager.GetString("license_plir_ERRORFormat", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenz stammt von anderem Hersteller ähnelt.
        /// </summary>
        public static string license_plir_ImportError {
            get {
                return ResourceManager.GetString("license_plir_ImportError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenz ist zu alt (benötigt wird min. Version 4.0 der Windows-Version oder 3.8 
        ///der Linux-Version), wenn das wirklich die korrekte Lizenz ist, aktualisieren Sie bitte die Software. Zur Information, die aktuelle 
        ///Version ist {{0}} ähnelt.
        /// </summary>
        public static string license_plir_LicenseTooOld {
            get {
                return ResourceManager.GetString("license_plir_LicenseTooOld", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Als Eldatro-PBX-Agent starten ähnelt.
        /// </summary>
        public static string license_pr_startAsLite {
            get {
                return ResourceManager.GetString("license_pr_startAsLite", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Aktivierung mit Kunden- und Lizenzschlüssel wurde als `{0}` gespeichert. ähnelt.
        /// </summary>
        public static string license_pt_activationSuccess {
            get {
                return ResourceManager.GetString("license_pt_activationSuccess", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Abgelaufene Lizenzen wieder hinzufügen ähnelt.
        /// </summary>
        public static string license_pt_availLicense_btn_activate {
            get {
                return ResourceManager.GetString("license_pt_availLicense_btn_activate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenz hinzufügen ähnelt.
        /// </summary>
        public static string license_pt_availLicense_btn_addNew {
            get {
                return ResourceManager.GetString("license_pt_availLicense_btn_addNew", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Abgelaufen ähnelt.
        /// </summary>
        public static string license_pt_availLicense_btn_expired {
            get {
                return ResourceManager.GetString("license_pt_availLicense_btn_expired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kundennummer ähnelt.
        /// </summary>
        public static string license_pt_availLicense_h_cu {
            get {
                return ResourceManager.GetString("license_pt_availLicense_h_cu", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenzschlüssel ähnelt.
        /// </summary>
        public static string license_pt_availLicense_h_key {
            get {
                return ResourceManager.GetString("license_pt_availLicense_h_key", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gültig bis ähnelt.
        /// </summary>
        public static string license_pt_availLicense_h_validUntil {
            get {
                return ResourceManager.GetString("license_pt_availLicense_h_validUntil", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wählen Sie Ihre gültige Agent-Lizenz aus ähnelt.
        /// </summary>
        public static string license_pt_availLicense_header_TfrmLicenseSplash {
            get {
                return ResourceManager.GetString("license_pt_availLicense_header_TfrmLicenseSplash", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Verfügbare Lizenzen ähnelt.
        /// </summary>
        public static string license_pt_availLicense_header_TfrmSettingsEditor {
            get {
                return ResourceManager.GetString("license_pt_availLicense_header_TfrmSettingsEditor", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Eldatro PBX-Agent ähnelt.
        /// </summary>
        public static string license_pt_btnGoLite {
            get {
                return ResourceManager.GetString("license_pt_btnGoLite", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wollen Sie diese Lizenz deaktivieren? ähnelt.
        /// </summary>
        public static string license_pt_confirmDeactivation {
            get {
                return ResourceManager.GetString("license_pt_confirmDeactivation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die {0} Tag ähnelt.
        /// </summary>
        public static string license_pt_countdown_days {
            get {
                return ResourceManager.GetString("license_pt_countdown_days", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die {0} Stunden ähnelt.
        /// </summary>
        public static string license_pt_countdown_hours {
            get {
                return ResourceManager.GetString("license_pt_countdown_hours", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die {0} Minuten ähnelt.
        /// </summary>
        public static string license_pt_countdown_minutes {
            get {
                return ResourceManager.GetString("license_pt_countdown_minutes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die {0} Sekunden ähnelt.
        /// </summary>
        public static string license_pt_countdown_seconds {
            get {
                return ResourceManager.GetString("license_pt_countdown_seconds", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenzdeaktivierung wurde erfolgreich durchgeführt ähnelt.
        /// </summary>
        public static string license_pt_deactivationSuccess {
            get {
                return ResourceManager.GetString("license_pt_deactivationSuccess", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Klicken Sie hier ähnelt.
        /// </summary>
        public static string license_pt_divStartGoLite {
            get {
                return ResourceManager.GetString("license_pt_divStartGoLite", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die testzeit-span-status ähnelt.
        /// </summary>
        public static string license_pt_formatTrialTimeSpan {
            get {
                return ResourceManager.GetString("license_pt_formatTrialTimeSpan", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die testzeit-span-status-abgelaufen ähnelt.
        /// </summary>
        public static string license_pt_formatTrialTimeSpanExpired {
            get {
                return ResourceManager.GetString("license_pt_formatTrialTimeSpanExpired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die testzeit-span-status-nicht abgelaufen ähnelt.
        /// </summary>
        public static string license_pt_formatTrialTimeSpanNotExpired {
            get {
                return ResourceManager.GetString("license_pt_formatTrialTimeSpanNotExpired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fehler beim Verarbeiten der Daten {{0}}, bitte später erneut versuchen ähnelt.
        /// </summary>
        public static string license_pt_handlerError {
            get {
                return ResourceManager.GetString("license_pt_handlerError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Timeout, tut uns leid ähnelt.
        /// </summary>
        public static string license_pt_handlerError_dalmeTro {
            get {
                return ResourceManager.GetString("license_pt_handlerError_dalmeTro", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wenn benötigt, kann der Nutzer die Software deaktivieren und mit einer anderen Lizenz aktivieren. ähnelt.
        /// </summary>
        public static string license_pt_help {
            get {
                return ResourceManager.GetString("license_pt_help", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenz wurde deaktiviert, kann aber von Eldatro erneut eingetragen werden ähnelt.
        /// </summary>
        public static string license_pt_licenseDeactivated {
            get {
                return ResourceManager.GetString("license_pt_licenseDeactivated", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wollen Sie auf Demo-Modus zurücksetzen? ähnelt.
        /// </summary>
        public static string license_pt_liteConfirmReset {
            get {
                return ResourceManager.GetString("license_pt_liteConfirmReset", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zurücksetzen ähnelt.
        /// </summary>
        public static string license_pt_liteReset {
            get {
                return ResourceManager.GetString("license_pt_liteReset", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fahren Sie fort mit Ihrer temporären Lizenz ähnelt.
        /// </summary>
        public static string license_pt_lnk_gotoActivateTrial_coninueTrial {
            get {
                return ResourceManager.GetString("license_pt_lnk_gotoActivateTrial_coninueTrial", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Laufende Authentifikation ähnelt.
        /// </summary>
        public static string license_pt_loading_status {
            get {
                return ResourceManager.GetString("license_pt_loading_status", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Agent PBX wird neu gestartet ähnelt.
        /// </summary>
        public static string license_pt_phoneRestarts {
            get {
                return ResourceManager.GetString("license_pt_phoneRestarts", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Agent PBX wird im Demo-Modus starten ähnelt.
        /// </summary>
        public static string license_pt_phoneSetInDemoMode {
            get {
                return ResourceManager.GetString("license_pt_phoneSetInDemoMode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Agent PBX wird gestartet ähnelt.
        /// </summary>
        public static string license_pt_phoneStarts {
            get {
                return ResourceManager.GetString("license_pt_phoneStarts", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kundennummer ähnelt.
        /// </summary>
        public static string license_pt_eldatro_customerNumber {
            get {
                return ResourceManager.GetString("license_pt_eldatro_customerNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lizenzen erwerben ähnelt.
        /// </summary>
        public static string license_pt_eldatro_footer_buy {
            get {
                return ResourceManager.GetString("license_pt_eldatro_footer_buy", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Neukunden können in ihrem Eldatro-Kundenkonto unter Erweiterte Einstellungen > Agenten die PBX-Agenten-
        ///Lizenzen aktivieren. ähnelt.
        /// </summary>
        public static string license_pt_eldatro_legend {
            get {
                return ResourceManager.GetString("license_pt_eldatro_legend", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Tage ähnelt.
        /// </summary>
        public static string license_pt_pluralDays {
            get {
                return ResourceManager.GetString("license_pt_pluralDays", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Stunden ähnelt.
        /// </summary>
        public static string license_pt_pluralHours {
            get {
                return ResourceManager.GetString("license_pt_pluralHours", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Minuten ähnelt.
        /// </summary>
        public static string license_pt_pluralMinutes {
            get {
                return ResourceManager.GetString("license_pt_pluralMinutes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Phone ist eingetragen ähnelt.
        /// </summary>
        public static string license_pt_registrationSuccess {
            get {
                return ResourceManager.GetString("license_pt_registrationSuccess", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Im Demo-Modus starten ähnelt.
        /// </summary>
        public static string license_pt_startAsDemo {
            get {
                return ResourceManager.GetString("license_pt_startAsDemo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Die Testlizenz wurde erfolgreich aktiviert ähnelt.
        /// </summary>
        public static string license_pt_trialActivationSuccess {
            get {
                return ResourceManager.GetString("license_pt_trialActivationSuccess", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Test abgelaufen, Benutzer im Demo-Modus ähnelt.
        /// </summary>
        public static string license_pt_trialExpired {
            get {
                return ResourceManager.GetString("license_pt_trialExpired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Testlizenz wieder aktiviert in diesem Durchgang, die Testzeit wird aktualisiert ähnelt.
        /// </summary>
        public static string license_pt_trialReactivationSuccess {
            get {
                return ResourceManager.GetString("license_pt_trialReactivationSuccess", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Demo ähnelt.
        /// </summary>
        public static string license_ptStatus_demo {
            get {
                return ResourceManager.GetString("license_ptStatus_demo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lite ähnelt.
        /// </summary>
        public static string license_ptStatus_lite {
            get {
                return ResourceManager.GetString("license_ptStatus_lite", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die registriert ähnelt.
        /// </summary>
        public static string license_ptStatus_registered {
            get {
                return ResourceManager.GetString("license_ptStatus_registered", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die unbekannt ähnelt.
        /// </summary>
        public static string license_ptStatus_unregistered {
            get {
                return ResourceManager.GetString("license_ptStatus_unregistered", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die re-register ähnelt.
        /// </summary>
        public static string license_ptTask_reregistering {
            get {
                return ResourceManager.GetString("license_ptTask_reregistering", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Abbrechen ähnelt.
        /// </summary>
        public static string license_span_dialog_confirm_button_cancel {
            get {
                return ResourceManager.GetString("license_span_dialog_confirm_button_cancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die OK ähnelt.
        /// </summary>
        public static string license_span_dialog_confirm_button_ok {
            get {
                return ResourceManager.GetString("license_span_dialog_confirm_button_ok", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kundennummern bestehen aus numerischen Zeichen (keine Leer- oder Sonderzeichen) und bestehen aus 
        ///mindestens 3 bis maximal 12 Ziffern. Diese finden sie in der Einladungs-E-Mail, die Sie bei Registrierung erhalten haben. Alternativ finden 
        ///Sie Ihre Kundennummer in Ihrem Kundenkonto unter Rechnungsinformationen und Verträge. ähnelt.
        /// </summary>
        public static string license_td_eldatro_cunr_hint {
            get {
                return ResourceManager.GetString("license_td_eldatro_cunr_hint", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wird von Eldatro verwendet, wenn Daten ähnelt.
        /// </summary>
        public static string license_td_start_have_license {
            get {
                return ResourceManager.GetString("license_td_start_have_license", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gerätetped noch nicht in die Datenbank registriert ist. ähnelt.
        /// </summary>
        public static string license_td_start_have_no_license {
            get {
                return ResourceManager.GetString("license_td_start_have_no_license", resourceCulture);
            }
        }
    }
}
