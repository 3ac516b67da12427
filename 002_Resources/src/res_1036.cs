/*
 * Exposes the license screens' display text, stored in the embedded resource set
 * Resources.res_1036, as static string properties. Each property getter passes a key identical to
 * its own name to one shared ResourceManager, together with the shared Culture value. The manager
 * is built lazily by the first property read, so no setup call is needed before use. Culture
 * starts as null, which makes every lookup follow the calling thread's current UI culture. Because
 * both backing fields are static, a culture set by one caller applies to every later lookup on
 * every thread until it is changed again.
 */
namespace Resources {

    /// <summary>
    /// All members are static, so the class acts only as a typed lookup table over a single
    /// resource set. The debugger attribute makes step-into skip these members, and the generator
    /// attribute marks the code as tool output that is rebuilt whenever its resource source is
    /// regenerated.
    /// </summary>
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    public class res_1036 {
        /// <summary>
        /// Stays null until the ResourceManager getter first runs and then holds the manager that
        /// every string property reads through; nothing else assigns it.
        /// </summary>
        private static global::System.Resources.ResourceManager resourceMan;
        /// <summary>
        /// Null by default, and passed unchanged to each GetString call; a null value makes
        /// ResourceManager resolve strings for the current thread's UI culture at the moment of
        /// each lookup.
        /// </summary>
        private static global::System.Globalization.CultureInfo resourceCulture;

        /// <summary>
        /// Internal, so code outside the assembly cannot create an instance, which it never needs
        /// because all members are static. The attribute suppresses the analysis rule that would
        /// flag this constructor as never called, since nothing in the class calls it.
        /// </summary>
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal res_1036() {
        }

        /// <summary>
        /// Every string property reaches the resources through this getter, so the first property
        /// read of any kind creates the manager. The Advanced browsable state only hides the member
        /// from some editor completion lists and has no effect at run time.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                // Lazy creation: the manager is built only once the field is found null. If two
                // threads arrive here together, each may build its own manager and the last
                // assignment is kept; both use the same base name and assembly, so either returns
                // the same strings.
                if (object.ReferenceEquals(resourceMan, null)) {
                    // The base name must match the manifest resource name compiled into this
                    // assembly. If the class or namespace is renamed without renaming the embedded
                    // resource, nothing fails here, but the first lookup throws
                    // MissingManifestResourceException because no neutral resources are found.
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Resources.res_1036", typeof(res_1036).Assembly);
                    // The field is assigned only after the constructor has returned, so another
                    // thread reading the field sees either null or a finished manager.
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        /// <summary>
        /// Lets callers pin one culture for all properties instead of following the thread's UI
        /// culture. It is the one piece of state that callers can change.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                // Returns whatever was last assigned, or null when nothing has been set, meaning
                // lookups currently follow the thread's UI culture.
                return resourceCulture;
            }
            set {
                // No validation is done; any CultureInfo, or null, is accepted. The change takes
                // effect at the next property read, since each getter reads the field on every
                // call, and assigning null restores the thread-based default.
                resourceCulture = value;
            }
        }

        /// <summary>
        /// Each property below follows the same pattern: its key is its own name, so renaming a
        /// property without renaming the resource entry makes it return null. Lookups are
        /// case-sensitive, because ResourceManager ignores case only when IgnoreCase is set.
        /// </summary>
        public static string license_a_have_license_info {
            get {
                // ResourceManager falls back from a specific culture to its parent and then to the
                // neutral resources; for example, with Culture set to de-AT it tries de-AT, then
                // de, then the neutral set. It returns null if the key is absent from all of them.
                return ResourceManager.GetString("license_a_have_license_info", resourceCulture);
            }
        }

        /// <summary>
        /// The activate and deactivate button captions are separate entries, so translating one
        /// never changes the other.
        /// </summary>
        public static string license_btn_activateLicense {
            get {
                return ResourceManager.GetString("license_btn_activateLicense", resourceCulture);
            }
        }

        public static string license_btn_deactivateLicense {
            get {
                return ResourceManager.GetString("license_btn_deactivateLicense", resourceCulture);
            }
        }

        /// <summary>
        /// The text comes back exactly as stored. If it contains placeholders, filling them in is
        /// left to the caller, since this getter does no formatting.
        /// </summary>
        public static string license_div_dialog_confirm_text {
            get {
                return ResourceManager.GetString("license_div_dialog_confirm_text", resourceCulture);
            }
        }

        /// <summary>
        /// Read on every access rather than cached here, so a change to Culture between two reads
        /// can return different text for the same property.
        /// </summary>
        public static string license_div_dialog_deactivate_body {
            get {
                return ResourceManager.GetString("license_div_dialog_deactivate_body", resourceCulture);
            }
        }

        /// <summary>
        /// The footer keys without a screen name are distinct entries from the footer keys that
        /// carry one further down, so each must be translated separately.
        /// </summary>
        public static string license_div_footer_buy {
            get {
                return ResourceManager.GetString("license_div_footer_buy", resourceCulture);
            }
        }

        public static string license_div_footer_terminate {
            get {
                return ResourceManager.GetString("license_div_footer_terminate", resourceCulture);
            }
        }

        /// <summary>
        /// Shares its wording theme with license_a_have_license_info above, but each key is looked
        /// up on its own, and a missing entry in one does not fall back to the other.
        /// </summary>
        public static string license_div_have_license_text {
            get {
                return ResourceManager.GetString("license_div_have_license_text", resourceCulture);
            }
        }

        public static string license_div_header_byline {
            get {
                return ResourceManager.GetString("license_div_header_byline", resourceCulture);
            }
        }

        /// <summary>
        /// The header title, text and byline are three independent keys; the class imposes no order
        /// or grouping on them, and any layout is up to the caller.
        /// </summary>
        public static string license_div_header_text {
            get {
                return ResourceManager.GetString("license_div_header_text", resourceCulture);
            }
        }

        public static string license_div_header_title {
            get {
                return ResourceManager.GetString("license_div_header_title", resourceCulture);
            }
        }

        /// <summary>
        /// Like every getter here, this does not throw when the key is missing from a culture that
        /// otherwise has resources; the fallback chain supplies the text, or null if no set has it.
        /// </summary>
        public static string license_div_loading {
            get {
                return ResourceManager.GetString("license_div_loading", resourceCulture);
            }
        }

        /// <summary>
        /// Returned as plain text; any markup or escaping required by where it is shown is applied
        /// by the caller, not by this class.
        /// </summary>
        public static string license_div_noscript {
            get {
                return ResourceManager.GetString("license_div_noscript", resourceCulture);
            }
        }

        /// <summary>
        /// The license form keys share the prefix license_div_page_license_form_, but the prefix
        /// carries no meaning to the lookup; each full name is matched exactly.
        /// </summary>
        public static string license_div_page_license_form_activate {
            get {
                return ResourceManager.GetString("license_div_page_license_form_activate", resourceCulture);
            }
        }

        /// <summary>
        /// The back-button caption here and license_lit_back further down are different keys and
        /// can hold different translations.
        /// </summary>
        public static string license_div_page_license_form_back_button {
            get {
                return ResourceManager.GetString("license_div_page_license_form_back_button", resourceCulture);
            }
        }

        public static string license_div_page_license_form_deactivate {
            get {
                return ResourceManager.GetString("license_div_page_license_form_deactivate", resourceCulture);
            }
        }

        /// <summary>
        /// Header and body text for the form are stored apart, so a caller that shows both reads
        /// this resource set twice.
        /// </summary>
        public static string license_div_page_license_form_header {
            get {
                return ResourceManager.GetString("license_div_page_license_form_header", resourceCulture);
            }
        }

        public static string license_div_page_license_form_text {
            get {
                return ResourceManager.GetString("license_div_page_license_form_text", resourceCulture);
            }
        }

        /// <summary>
        /// The trial keys come in groups for the states deactivated, expired, new and not_expired.
        /// The lookup knows nothing about the trial state; the caller picks which property to read.
        /// </summary>
        public static string license_div_page_license_trial_deactivated_info {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_deactivated_info", resourceCulture);
            }
        }

        /// <summary>
        /// The expired group offers two targets, demo and license form, each with its own caption
        /// key.
        /// </summary>
        public static string license_div_page_license_trial_expired_go_demo {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_expired_go_demo", resourceCulture);
            }
        }

        public static string license_div_page_license_trial_expired_go_license_form {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_expired_go_license_form", resourceCulture);
            }
        }

        public static string license_div_page_license_trial_expired_info {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_expired_info", resourceCulture);
            }
        }

        /// <summary>
        /// The new-trial group has info, demo and start captions, kept as three separate entries.
        /// </summary>
        public static string license_div_page_license_trial_new_go_demo {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_new_go_demo", resourceCulture);
            }
        }

        public static string license_div_page_license_trial_new_info {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_new_info", resourceCulture);
            }
        }

        public static string license_div_page_license_trial_new_start {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_new_start", resourceCulture);
            }
        }

        /// <summary>
        /// The not-expired group mirrors the new-trial group with its own go_demo, info and start
        /// keys, so the two states can be worded differently.
        /// </summary>
        public static string license_div_page_license_trial_not_expired_go_demo {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_not_expired_go_demo", resourceCulture);
            }
        }

        public static string license_div_page_license_trial_not_expired_info {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_not_expired_info", resourceCulture);
            }
        }

        public static string license_div_page_license_trial_not_expired_start {
            get {
                return ResourceManager.GetString("license_div_page_license_trial_not_expired_start", resourceCulture);
            }
        }

        /// <summary>
        /// Differs from license_pt_phoneStarts further down only in its middle segment; since
        /// matching is by exact name, the two are separate entries.
        /// </summary>
        public static string license_div_phone_starts {
            get {
                return ResourceManager.GetString("license_div_phone_starts", resourceCulture);
            }
        }

        /// <summary>
        /// The keys that carry TfrmLicenseSplash or TfrmSettingsEditor are per-screen variants of
        /// the generic footer keys above; a caller chooses the variant, and this class does not
        /// select it by screen.
        /// </summary>
        public static string license_div_TfrmLicenseSplash_footer_buy {
            get {
                return ResourceManager.GetString("license_div_TfrmLicenseSplash_footer_buy", resourceCulture);
            }
        }

        public static string license_div_TfrmLicenseSplash_footer_terminate {
            get {
                return ResourceManager.GetString("license_div_TfrmLicenseSplash_footer_terminate", resourceCulture);
            }
        }

        /// <summary>
        /// Only the buy footer has a TfrmSettingsEditor variant here; that screen has no terminate
        /// footer key in this class.
        /// </summary>
        public static string license_div_TfrmSettingsEditor_footer_buy {
            get {
                return ResourceManager.GetString("license_div_TfrmSettingsEditor_footer_buy", resourceCulture);
            }
        }

        /// <summary>
        /// The key keeps its leading zeros, so it is a different entry from one ending in plain 1;
        /// any code that builds such keys from numbers has to reproduce this exact text.
        /// </summary>
        public static string license_ENUMSTR_001 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_001", resourceCulture);
            }
        }

        /// <summary>
        /// The license_ENUMSTR_ keys are plain text names. This class does not convert numbers into
        /// keys, so each numbered entry is reachable only through its own property or by passing
        /// the exact name to ResourceManager.
        /// </summary>
        public static string license_ENUMSTR_1001 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1001", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1005 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1005", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1009 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1009", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1011 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1011", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1013 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1013", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1015 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1015", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1017 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1017", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1021 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1021", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1023 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1023", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1025 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1025", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1031 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_1031", resourceCulture);
            }
        }

        /// <summary>
        /// The suffixes are not contiguous, and nothing here fills the gaps: a key for any other
        /// number is simply absent from this class and would return null if requested directly.
        /// </summary>
        public static string license_ENUMSTR_2021 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2021", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2023 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2023", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2025 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2025", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2151 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2151", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2171 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2171", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2173 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2173", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2277 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2277", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2279 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2279", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2281 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2281", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2307 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2307", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2309 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2309", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2313 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_2313", resourceCulture);
            }
        }

        /// <summary>
        /// Like every ENUMSTR property, this resolves through the same Culture field, so all of
        /// these messages switch language together.
        /// </summary>
        public static string license_ENUMSTR_3031 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_3031", resourceCulture);
            }
        }

        public static string license_ENUMSTR_3032 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_3032", resourceCulture);
            }
        }

        public static string license_ENUMSTR_3041 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_3041", resourceCulture);
            }
        }

        public static string license_ENUMSTR_3051 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_3051", resourceCulture);
            }
        }

        public static string license_ENUMSTR_3061 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_3061", resourceCulture);
            }
        }

        public static string license_ENUMSTR_4011 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_4011", resourceCulture);
            }
        }

        public static string license_ENUMSTR_5001 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_5001", resourceCulture);
            }
        }

        public static string license_ENUMSTR_9001 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_9001", resourceCulture);
            }
        }

        public static string license_ENUMSTR_9003 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_9003", resourceCulture);
            }
        }

        public static string license_ENUMSTR_9005 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_9005", resourceCulture);
            }
        }

        public static string license_ENUMSTR_9201 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_9201", resourceCulture);
            }
        }

        public static string license_ENUMSTR_9203 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_9203", resourceCulture);
            }
        }

        public static string license_ENUMSTR_9501 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_9501", resourceCulture);
            }
        }

        /// <summary>
        /// The highest-numbered ENUMSTR entry; its position at the end of the list reflects only
        /// the ordering of the names.
        /// </summary>
        public static string license_ENUMSTR_9999 {
            get {
                return ResourceManager.GetString("license_ENUMSTR_9999", resourceCulture);
            }
        }

        /// <summary>
        /// The hint and link texts are separate keys; a link target, if the link text holds one, is
        /// returned as stored and nothing here checks it.
        /// </summary>
        public static string license_git_PotentialActivationKeys_hint {
            get {
                return ResourceManager.GetString("license_git_PotentialActivationKeys_hint", resourceCulture);
            }
        }

        public static string license_git_PotentialActivationKeys_link {
            get {
                return ResourceManager.GetString("license_git_PotentialActivationKeys_link", resourceCulture);
            }
        }

        /// <summary>
        /// The customer-number and license-key labels are separate entries, so the two fields can
        /// be worded independently.
        /// </summary>
        public static string license_lbl_customerNumber {
            get {
                return ResourceManager.GetString("license_lbl_customerNumber", resourceCulture);
            }
        }

        public static string license_lbl_licenseKey {
            get {
                return ResourceManager.GetString("license_lbl_licenseKey", resourceCulture);
            }
        }

        /// <summary>
        /// The three summary labels carry only caption text; the counts shown next to them come
        /// from elsewhere and are not produced by this class.
        /// </summary>
        public static string license_lbl_summary_cnt_available {
            get {
                return ResourceManager.GetString("license_lbl_summary_cnt_available", resourceCulture);
            }
        }

        public static string license_lbl_summary_cnt_licenseCounter {
            get {
                return ResourceManager.GetString("license_lbl_summary_cnt_licenseCounter", resourceCulture);
            }
        }

        public static string license_lbl_summary_cnt_registeredPhones {
            get {
                return ResourceManager.GetString("license_lbl_summary_cnt_registeredPhones", resourceCulture);
            }
        }

        public static string license_lit_back {
            get {
                return ResourceManager.GetString("license_lit_back", resourceCulture);
            }
        }

        public static string license_lit_close_licenses_list {
            get {
                return ResourceManager.GetString("license_lit_close_licenses_list", resourceCulture);
            }
        }

        /// <summary>
        /// The cancel and confirm texts for the deactivation dialog are independent of the generic
        /// confirm dialog buttons near the end of the class, so the two dialogs can label their
        /// buttons differently.
        /// </summary>
        public static string license_lit_dialog_deactivate_cancel {
            get {
                return ResourceManager.GetString("license_lit_dialog_deactivate_cancel", resourceCulture);
            }
        }

        public static string license_lit_dialog_deactivate_confirm {
            get {
                return ResourceManager.GetString("license_lit_dialog_deactivate_confirm", resourceCulture);
            }
        }

        /// <summary>
        /// The license_lnk_ keys hold link captions only; where a link leads is decided by the
        /// caller.
        /// </summary>
        public static string license_lnk_gotoActivateLicense {
            get {
                return ResourceManager.GetString("license_lnk_gotoActivateLicense", resourceCulture);
            }
        }

        public static string license_lnk_gotoActivateTrial {
            get {
                return ResourceManager.GetString("license_lnk_gotoActivateTrial", resourceCulture);
            }
        }

        public static string license_lnk_infoActivateLicense {
            get {
                return ResourceManager.GetString("license_lnk_infoActivateLicense", resourceCulture);
            }
        }

        public static string license_lnk_startInDemoMode {
            get {
                return ResourceManager.GetString("license_lnk_startInDemoMode", resourceCulture);
            }
        }

        /// <summary>
        /// The license_pa_ entries activation, deactivation, startingInDemoMode and trialActivation
        /// are four independent keys sharing one prefix.
        /// </summary>
        public static string license_pa_activation {
            get {
                return ResourceManager.GetString("license_pa_activation", resourceCulture);
            }
        }

        public static string license_pa_deactivation {
            get {
                return ResourceManager.GetString("license_pa_deactivation", resourceCulture);
            }
        }

        public static string license_pa_startingInDemoMode {
            get {
                return ResourceManager.GetString("license_pa_startingInDemoMode", resourceCulture);
            }
        }

        public static string license_pa_trialActivation {
            get {
                return ResourceManager.GetString("license_pa_trialActivation", resourceCulture);
            }
        }

        /// <summary>
        /// The license_plir_ keys each hold one message; a caller chooses which of the four to
        /// show, since this class does no mapping from an error to a key.
        /// </summary>
        public static string license_plir_BadBrand {
            get {
                return ResourceManager.GetString("license_plir_BadBrand", resourceCulture);
            }
        }

        /// <summary>
        /// Returns the stored text unchanged even if its name suggests a format pattern; any
        /// string.Format call and its arguments belong to the caller.
        /// </summary>
        public static string license_plir_ERRORFormat {
            get {
                return ResourceManager.GetString("license_plir_ERRORFormat", resourceCulture);
            }
        }

        public static string license_plir_ImportError {
            get {
                return ResourceManager.GetString("license_plir_ImportError", resourceCulture);
            }
        }

        public static string license_plir_LicenseTooOld {
            get {
                return ResourceManager.GetString("license_plir_LicenseTooOld", resourceCulture);
            }
        }

        public static string license_pr_startAsLite {
            get {
                return ResourceManager.GetString("license_pr_startAsLite", resourceCulture);
            }
        }

        public static string license_pt_activationSuccess {
            get {
                return ResourceManager.GetString("license_pt_activationSuccess", resourceCulture);
            }
        }

        /// <summary>
        /// The available-license keys split into buttons (activate, addNew, expired), column
        /// headings (cu, key, validUntil) and per-screen headers, each a separate lookup.
        /// </summary>
        public static string license_pt_availLicense_btn_activate {
            get {
                return ResourceManager.GetString("license_pt_availLicense_btn_activate", resourceCulture);
            }
        }

        public static string license_pt_availLicense_btn_addNew {
            get {
                return ResourceManager.GetString("license_pt_availLicense_btn_addNew", resourceCulture);
            }
        }

        public static string license_pt_availLicense_btn_expired {
            get {
                return ResourceManager.GetString("license_pt_availLicense_btn_expired", resourceCulture);
            }
        }

        public static string license_pt_availLicense_h_cu {
            get {
                return ResourceManager.GetString("license_pt_availLicense_h_cu", resourceCulture);
            }
        }

        public static string license_pt_availLicense_h_key {
            get {
                return ResourceManager.GetString("license_pt_availLicense_h_key", resourceCulture);
            }
        }

        public static string license_pt_availLicense_h_validUntil {
            get {
                return ResourceManager.GetString("license_pt_availLicense_h_validUntil", resourceCulture);
            }
        }

        /// <summary>
        /// A per-screen header: the TfrmLicenseSplash and TfrmSettingsEditor versions can differ,
        /// and the caller decides which screen it is on.
        /// </summary>
        public static string license_pt_availLicense_header_TfrmLicenseSplash {
            get {
                return ResourceManager.GetString("license_pt_availLicense_header_TfrmLicenseSplash", resourceCulture);
            }
        }

        public static string license_pt_availLicense_header_TfrmSettingsEditor {
            get {
                return ResourceManager.GetString("license_pt_availLicense_header_TfrmSettingsEditor", resourceCulture);
            }
        }

        public static string license_pt_btnGoLite {
            get {
                return ResourceManager.GetString("license_pt_btnGoLite", resourceCulture);
            }
        }

        public static string license_pt_confirmDeactivation {
            get {
                return ResourceManager.GetString("license_pt_confirmDeactivation", resourceCulture);
            }
        }

        /// <summary>
        /// Days, hours, minutes and seconds are separate entries, so a countdown display reads up
        /// to four keys; this class neither computes nor combines the time parts.
        /// </summary>
        public static string license_pt_countdown_days {
            get {
                return ResourceManager.GetString("license_pt_countdown_days", resourceCulture);
            }
        }

        public static string license_pt_countdown_hours {
            get {
                return ResourceManager.GetString("license_pt_countdown_hours", resourceCulture);
            }
        }

        public static string license_pt_countdown_minutes {
            get {
                return ResourceManager.GetString("license_pt_countdown_minutes", resourceCulture);
            }
        }

        public static string license_pt_countdown_seconds {
            get {
                return ResourceManager.GetString("license_pt_countdown_seconds", resourceCulture);
            }
        }

        public static string license_pt_deactivationSuccess {
            get {
                return ResourceManager.GetString("license_pt_deactivationSuccess", resourceCulture);
            }
        }

        public static string license_pt_divStartGoLite {
            get {
                return ResourceManager.GetString("license_pt_divStartGoLite", resourceCulture);
            }
        }

        /// <summary>
        /// Three trial time-span texts exist: this base key plus Expired and NotExpired variants.
        /// Whichever applies is chosen by the caller; the getter only returns the stored text.
        /// </summary>
        public static string license_pt_formatTrialTimeSpan {
            get {
                return ResourceManager.GetString("license_pt_formatTrialTimeSpan", resourceCulture);
            }
        }

        public static string license_pt_formatTrialTimeSpanExpired {
            get {
                return ResourceManager.GetString("license_pt_formatTrialTimeSpanExpired", resourceCulture);
            }
        }

        public static string license_pt_formatTrialTimeSpanNotExpired {
            get {
                return ResourceManager.GetString("license_pt_formatTrialTimeSpanNotExpired", resourceCulture);
            }
        }

        /// <summary>
        /// The base handler error text and its license_pt_handlerError_dalmeTro variant are
        /// separate entries, so changing one leaves the other unchanged.
        /// </summary>
        public static string license_pt_handlerError {
            get {
                return ResourceManager.GetString("license_pt_handlerError", resourceCulture);
            }
        }

        public static string license_pt_handlerError_dalmeTro {
            get {
                return ResourceManager.GetString("license_pt_handlerError_dalmeTro", resourceCulture);
            }
        }

        public static string license_pt_help {
            get {
                return ResourceManager.GetString("license_pt_help", resourceCulture);
            }
        }

        public static string license_pt_licenseDeactivated {
            get {
                return ResourceManager.GetString("license_pt_licenseDeactivated", resourceCulture);
            }
        }

        /// <summary>
        /// The confirm-reset prompt and the reset text are stored apart, so a confirmation flow
        /// reads both keys.
        /// </summary>
        public static string license_pt_liteConfirmReset {
            get {
                return ResourceManager.GetString("license_pt_liteConfirmReset", resourceCulture);
            }
        }

        public static string license_pt_liteReset {
            get {
                return ResourceManager.GetString("license_pt_liteReset", resourceCulture);
            }
        }

        /// <summary>
        /// The key is matched exactly as written here, so a resource entry with any other spelling
        /// would not be found and the property would return null.
        /// </summary>
        public static string license_pt_lnk_gotoActivateTrial_coninueTrial {
            get {
                return ResourceManager.GetString("license_pt_lnk_gotoActivateTrial_coninueTrial", resourceCulture);
            }
        }

        public static string license_pt_loading_status {
            get {
                return ResourceManager.GetString("license_pt_loading_status", resourceCulture);
            }
        }

        /// <summary>
        /// The phone status keys phoneRestarts, phoneSetInDemoMode and phoneStarts are independent
        /// and carry no ordering between them.
        /// </summary>
        public static string license_pt_phoneRestarts {
            get {
                return ResourceManager.GetString("license_pt_phoneRestarts", resourceCulture);
            }
        }

        public static string license_pt_phoneSetInDemoMode {
            get {
                return ResourceManager.GetString("license_pt_phoneSetInDemoMode", resourceCulture);
            }
        }

        public static string license_pt_phoneStarts {
            get {
                return ResourceManager.GetString("license_pt_phoneStarts", resourceCulture);
            }
        }

        /// <summary>
        /// The three license_pt_eldatro_ keys, together with license_td_eldatro_cunr_hint near the
        /// end, form their own group and use the same lookup as every other property.
        /// </summary>
        public static string license_pt_eldatro_customerNumber {
            get {
                return ResourceManager.GetString("license_pt_eldatro_customerNumber", resourceCulture);
            }
        }

        public static string license_pt_eldatro_footer_buy {
            get {
                return ResourceManager.GetString("license_pt_eldatro_footer_buy", resourceCulture);
            }
        }

        public static string license_pt_eldatro_legend {
            get {
                return ResourceManager.GetString("license_pt_eldatro_legend", resourceCulture);
            }
        }

        /// <summary>
        /// The plural forms for days, hours and minutes are separate from the countdown keys above,
        /// and there is no plural key for seconds in this class.
        /// </summary>
        public static string license_pt_pluralDays {
            get {
                return ResourceManager.GetString("license_pt_pluralDays", resourceCulture);
            }
        }

        public static string license_pt_pluralHours {
            get {
                return ResourceManager.GetString("license_pt_pluralHours", resourceCulture);
            }
        }

        public static string license_pt_pluralMinutes {
            get {
                return ResourceManager.GetString("license_pt_pluralMinutes", resourceCulture);
            }
        }

        /// <summary>
        /// The success messages for registration, trial activation and trial reactivation are three
        /// separate entries and are never combined here.
        /// </summary>
        public static string license_pt_registrationSuccess {
            get {
                return ResourceManager.GetString("license_pt_registrationSuccess", resourceCulture);
            }
        }

        public static string license_pt_startAsDemo {
            get {
                return ResourceManager.GetString("license_pt_startAsDemo", resourceCulture);
            }
        }

        public static string license_pt_trialActivationSuccess {
            get {
                return ResourceManager.GetString("license_pt_trialActivationSuccess", resourceCulture);
            }
        }

        public static string license_pt_trialExpired {
            get {
                return ResourceManager.GetString("license_pt_trialExpired", resourceCulture);
            }
        }

        public static string license_pt_trialReactivationSuccess {
            get {
                return ResourceManager.GetString("license_pt_trialReactivationSuccess", resourceCulture);
            }
        }

        /// <summary>
        /// The four license_ptStatus_ keys hold display text only; the status value that decides
        /// which one is shown lives outside this class.
        /// </summary>
        public static string license_ptStatus_demo {
            get {
                return ResourceManager.GetString("license_ptStatus_demo", resourceCulture);
            }
        }

        public static string license_ptStatus_lite {
            get {
                return ResourceManager.GetString("license_ptStatus_lite", resourceCulture);
            }
        }

        public static string license_ptStatus_registered {
            get {
                return ResourceManager.GetString("license_ptStatus_registered", resourceCulture);
            }
        }

        public static string license_ptStatus_unregistered {
            get {
                return ResourceManager.GetString("license_ptStatus_unregistered", resourceCulture);
            }
        }

        public static string license_ptTask_reregistering {
            get {
                return ResourceManager.GetString("license_ptTask_reregistering", resourceCulture);
            }
        }

        /// <summary>
        /// The generic confirm dialog's cancel and OK captions, separate from the deactivation
        /// dialog texts above.
        /// </summary>
        public static string license_span_dialog_confirm_button_cancel {
            get {
                return ResourceManager.GetString("license_span_dialog_confirm_button_cancel", resourceCulture);
            }
        }

        public static string license_span_dialog_confirm_button_ok {
            get {
                return ResourceManager.GetString("license_span_dialog_confirm_button_ok", resourceCulture);
            }
        }

        public static string license_td_eldatro_cunr_hint {
            get {
                return ResourceManager.GetString("license_td_eldatro_cunr_hint", resourceCulture);
            }
        }

        /// <summary>
        /// The have-license and have-no-license start texts are a pair of independent keys; a
        /// caller shows one or the other.
        /// </summary>
        public static string license_td_start_have_license {
            get {
                return ResourceManager.GetString("license_td_start_have_license", resourceCulture);
            }
        }

        /// <summary>
        /// The last property follows the same rule as all the others: a key identical to the name,
        /// the shared Culture, and null when no resource set in the fallback chain holds it.
        /// </summary>
        public static string license_td_start_have_no_license {
            get {
                return ResourceManager.GetString("license_td_start_have_no_license", resourceCulture);
            }
        }
    }
}
