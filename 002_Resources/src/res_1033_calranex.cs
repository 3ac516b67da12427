/*
 * Exposes a fixed list of localized strings, all with keys starting with "license_", as static
 * read-only properties. Each property is looked up in an embedded resource table. The
 * ResourceManager property builds one shared manager the first time it is read, tied to a base
 * name and to this class's assembly. Every string property then asks that manager for one key and
 * passes the shared Culture value. The class keeps no copies of strings, so each read does a fresh
 * lookup and a change to Culture shows on the next read of any property.
 */
namespace Resources
{
    /// <summary>
    /// With the debugger's Just My Code setting on, these members count as non-user code, so
    /// stepping into a property getter steps over it and breakpoints placed inside may not be hit.
    /// </summary>
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    public class res_1033_calranex
    {
        /// <summary>
        /// Stays null until ResourceManager is first read, then holds that manager for the life of
        /// the process; nothing in this class resets or replaces it.
        /// </summary>
        private static global::System.Resources.ResourceManager resourceMan;

        /// <summary>
        /// Starts as null and is changed only through the Culture setter. A null culture passed to
        /// GetString means each lookup uses the calling thread's CurrentUICulture at the moment of
        /// the call, so different threads can get different languages.
        /// </summary>
        private static global::System.Globalization.CultureInfo resourceCulture;

        /// <summary>
        /// Internal and empty: every member is static, so an instance would carry no state, and
        /// code outside this assembly cannot create one at all.
        /// </summary>
        internal res_1033_calranex()
        {
        }

        /// <summary>
        /// Advanced browsability only hides the member from code completion in some editor
        /// settings; it does not limit who may call it.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                // Compares the reference directly against null to decide whether the shared
                // manager still has to be built; once it is set, this branch is skipped on every
                // later read.
                if ((object.ReferenceEquals(resourceMan, null)))
                {
                    // The base name must match the embedded resource's manifest name without its
                    // ".resources" ending, and the assembly argument tells the manager where to
                    // find the neutral resources and where satellite assemblies are found. The
                    // constructor does not check that these resources exist. A wrong name only
                    // shows up later, when the first GetString call throws
                    // MissingManifestResourceException because no resources for any culture in the
                    // fallback chain can be found.
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Resources.res_1033_calranex", typeof(res_1033_calranex).Assembly);
                    // The field is assigned only after the manager is fully constructed. If two
                    // threads both see null, each builds a manager and the last assignment wins.
                    // Both managers read the same embedded resources, so callers of either get
                    // equal strings.
                    resourceMan = temp;
                }
                // Returns the stored instance, so all string properties below share one manager
                // and its per-culture cache of loaded resource sets.
                return resourceMan;
            }
        }

        /// <summary>
        /// Static and shared by every caller and thread in the process, unlike CurrentUICulture,
        /// which is per thread. Setting it overrides the thread culture for every property in this
        /// class until it is set back to null.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture
        {
            get
            {
                // Returns exactly what was last assigned, which is null unless the setter has been
                // called.
                return resourceCulture;
            }
            set
            {
                // Accepts any value, including null, with no check. Setting a culture with no
                // satellite resources falls back through its parents. For example, assigning fr-CA
                // when only an fr satellite exists makes lookups try fr-CA, then fr, then the
                // neutral resources in the main assembly.
                resourceCulture = value;
            }
        }

        /// <summary>
        /// Every string property follows this pattern: the key literal equals the property name.
        /// GetString returns null when no resource set in the culture's fallback chain has that
        /// key, so a caller may receive null rather than an exception. A key stored with a
        /// non-string value makes GetString throw InvalidOperationException instead.
        /// </summary>
        public static string license_btn_activateSoftware
        {
            get
            {
                // This call runs on every read and returns nothing cached by this class. The
                // manager keeps loaded resource sets per culture, so repeated reads do not reload
                // the embedded data.
                return ResourceManager.GetString("license_btn_activateSoftware", resourceCulture);
            }
        }

        public static string license_btn_deactivateSoftware
        {
            get
            {
                return ResourceManager.GetString("license_btn_deactivateSoftware", resourceCulture);
            }
        }

        public static string license_btn_dropLITE
        {
            get
            {
                return ResourceManager.GetString("license_btn_dropLITE", resourceCulture);
            }
        }

        public static string license_btn_startDEMO
        {
            get
            {
                return ResourceManager.GetString("license_btn_startDEMO", resourceCulture);
            }
        }

        public static string license_btn_startLITE
        {
            get
            {
                return ResourceManager.GetString("license_btn_startLITE", resourceCulture);
            }
        }

        public static string license_btn_startTRIAL
        {
            get
            {
                return ResourceManager.GetString("license_btn_startTRIAL", resourceCulture);
            }
        }

        public static string license_btn_terminateSoftware
        {
            get
            {
                return ResourceManager.GetString("license_btn_terminateSoftware", resourceCulture);
            }
        }

        public static string license_btn_webLink
        {
            get
            {
                return ResourceManager.GetString("license_btn_webLink", resourceCulture);
            }
        }

        /// <summary>
        /// The wizard button keys follow the same lookup path. Their values come only from the
        /// resource table, so changing the shown text means editing the stored resource, not this
        /// class.
        /// </summary>
        public static string license_btn_wizard_back
        {
            get
            {
                return ResourceManager.GetString("license_btn_wizard_back", resourceCulture);
            }
        }

        public static string license_btn_wizard_goto_lite
        {
            get
            {
                return ResourceManager.GetString("license_btn_wizard_goto_lite", resourceCulture);
            }
        }

        public static string license_btn_wizard_goto_real
        {
            get
            {
                return ResourceManager.GetString("license_btn_wizard_goto_real", resourceCulture);
            }
        }

        public static string license_btn_wizard_goto_trial
        {
            get
            {
                return ResourceManager.GetString("license_btn_wizard_goto_trial", resourceCulture);
            }
        }

        /// <summary>
        /// This is a single key read like the rest. The class applies no trimming, casing or
        /// padding, so any spacing around the stored text reaches the caller as is.
        /// </summary>
        public static string license_div_or
        {
            get
            {
                return ResourceManager.GetString("license_div_or", resourceCulture);
            }
        }

        /// <summary>
        /// The numeric suffixes in the ENUMSTR keys are not consecutive: 001, then 1001, 1005 and
        /// so on. Each one is a separate literal key. This class has no lookup by number, so a
        /// number without its own property here cannot be read through this class.
        /// </summary>
        public static string license_ENUMSTR_001
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_001", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1001
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_1001", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1005
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_1005", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1009
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_1009", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1011
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_1011", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1013
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_1013", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1015
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_1015", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1017
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_1017", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1021
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_1021", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1023
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_1023", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1025
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_1025", resourceCulture);
            }
        }

        public static string license_ENUMSTR_1031
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_1031", resourceCulture);
            }
        }

        /// <summary>
        /// The 2000-range keys continue the same pattern. Adding a number between two existing ones
        /// needs both a resource entry and a matching property with the identical key literal.
        /// </summary>
        public static string license_ENUMSTR_2021
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_2021", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2023
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_2023", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2025
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_2025", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2151
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_2151", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2171
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_2171", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2173
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_2173", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2277
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_2277", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2279
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_2279", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2281
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_2281", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2307
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_2307", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2309
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_2309", resourceCulture);
            }
        }

        public static string license_ENUMSTR_2313
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_2313", resourceCulture);
            }
        }

        public static string license_ENUMSTR_3031
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_3031", resourceCulture);
            }
        }

        public static string license_ENUMSTR_3032
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_3032", resourceCulture);
            }
        }

        public static string license_ENUMSTR_3041
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_3041", resourceCulture);
            }
        }

        public static string license_ENUMSTR_3051
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_3051", resourceCulture);
            }
        }

        public static string license_ENUMSTR_3061
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_3061", resourceCulture);
            }
        }

        /// <summary>
        /// As with every key here, a translated culture missing this entry does not fail; the
        /// lookup falls back to the parent culture or the neutral resources for this key alone.
        /// </summary>
        public static string license_ENUMSTR_4011
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_4011", resourceCulture);
            }
        }

        public static string license_ENUMSTR_5001
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_5001", resourceCulture);
            }
        }

        public static string license_ENUMSTR_9001
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_9001", resourceCulture);
            }
        }

        public static string license_ENUMSTR_9003
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_9003", resourceCulture);
            }
        }

        public static string license_ENUMSTR_9005
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_9005", resourceCulture);
            }
        }

        public static string license_ENUMSTR_9201
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_9201", resourceCulture);
            }
        }

        public static string license_ENUMSTR_9203
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_9203", resourceCulture);
            }
        }

        public static string license_ENUMSTR_9501
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_9501", resourceCulture);
            }
        }

        /// <summary>
        /// This is the last ENUMSTR key. The suffixes are only parts of key names; nothing in this
        /// class turns them into values or checks their range.
        /// </summary>
        public static string license_ENUMSTR_9999
        {
            get
            {
                return ResourceManager.GetString("license_ENUMSTR_9999", resourceCulture);
            }
        }

        /// <summary>
        /// The label keys are read the same way. Nothing here ties a label key to the matching
        /// literal key, such as customerNumber appearing under both lbl and lit, so each has its
        /// own entry and its own translation.
        /// </summary>
        public static string license_lbl_customerNumber
        {
            get
            {
                return ResourceManager.GetString("license_lbl_customerNumber", resourceCulture);
            }
        }

        public static string license_lbl_info_available_keys
        {
            get
            {
                return ResourceManager.GetString("license_lbl_info_available_keys", resourceCulture);
            }
        }

        public static string license_lbl_licenseKey
        {
            get
            {
                return ResourceManager.GetString("license_lbl_licenseKey", resourceCulture);
            }
        }

        /// <summary>
        /// The summary counter keys hold only stored text. No counts are computed or inserted here;
        /// any numbers shown beside or inside these strings are supplied by the caller.
        /// </summary>
        public static string license_lbl_summary_cnt_available
        {
            get
            {
                return ResourceManager.GetString("license_lbl_summary_cnt_available", resourceCulture);
            }
        }

        public static string license_lbl_summary_cnt_licenseCounter
        {
            get
            {
                return ResourceManager.GetString("license_lbl_summary_cnt_licenseCounter", resourceCulture);
            }
        }

        public static string license_lbl_summary_cnt_registeredPhones
        {
            get
            {
                return ResourceManager.GetString("license_lbl_summary_cnt_registeredPhones", resourceCulture);
            }
        }

        public static string license_lbl_wizard_goto_lite_master
        {
            get
            {
                return ResourceManager.GetString("license_lbl_wizard_goto_lite_master", resourceCulture);
            }
        }

        public static string license_lbl_wizard_goto_lite_sub
        {
            get
            {
                return ResourceManager.GetString("license_lbl_wizard_goto_lite_sub", resourceCulture);
            }
        }

        public static string license_lbl_wizard_goto_trial_master
        {
            get
            {
                return ResourceManager.GetString("license_lbl_wizard_goto_trial_master", resourceCulture);
            }
        }

        public static string license_lbl_wizard_goto_trial_sub
        {
            get
            {
                return ResourceManager.GetString("license_lbl_wizard_goto_trial_sub", resourceCulture);
            }
        }

        public static string license_lit_customerNumber
        {
            get
            {
                return ResourceManager.GetString("license_lit_customerNumber", resourceCulture);
            }
        }

        /// <summary>
        /// The cancel and confirm texts for the deactivation dialog are separate keys. A culture
        /// missing one of them can show that one in the fallback language while the other is
        /// translated.
        /// </summary>
        public static string license_lit_dialog_deactivate_cancel
        {
            get
            {
                return ResourceManager.GetString("license_lit_dialog_deactivate_cancel", resourceCulture);
            }
        }

        public static string license_lit_dialog_deactivate_confirm
        {
            get
            {
                return ResourceManager.GetString("license_lit_dialog_deactivate_confirm", resourceCulture);
            }
        }

        public static string license_lit_error_close
        {
            get
            {
                return ResourceManager.GetString("license_lit_error_close", resourceCulture);
            }
        }

        public static string license_lit_licenseKey
        {
            get
            {
                return ResourceManager.GetString("license_lit_licenseKey", resourceCulture);
            }
        }

        public static string license_lit_option_real_header
        {
            get
            {
                return ResourceManager.GetString("license_lit_option_real_header", resourceCulture);
            }
        }

        public static string license_lnk_info_available_keys
        {
            get
            {
                return ResourceManager.GetString("license_lnk_info_available_keys", resourceCulture);
            }
        }

        /// <summary>
        /// The plir keys are looked up like all others and returned unchanged.
        /// </summary>
        public static string license_plir_BadBrand
        {
            get
            {
                return ResourceManager.GetString("license_plir_BadBrand", resourceCulture);
            }
        }

        /// <summary>
        /// Returned unformatted. If the stored text holds composite-format placeholders, the caller
        /// fills them, and a mismatch between placeholders and arguments would surface in the
        /// caller's formatting call, not here.
        /// </summary>
        public static string license_plir_ERRORFormat
        {
            get
            {
                return ResourceManager.GetString("license_plir_ERRORFormat", resourceCulture);
            }
        }

        public static string license_plir_ImportError
        {
            get
            {
                return ResourceManager.GetString("license_plir_ImportError", resourceCulture);
            }
        }

        public static string license_plir_LicenseTooOld
        {
            get
            {
                return ResourceManager.GetString("license_plir_LicenseTooOld", resourceCulture);
            }
        }

        public static string license_pt_activationSuccess
        {
            get
            {
                return ResourceManager.GetString("license_pt_activationSuccess", resourceCulture);
            }
        }

        /// <summary>
        /// The available-license keys, both the buttons and the h_ column headers, are independent
        /// lookups. Reading one does not load or check the others, beyond the shared manager
        /// loading the whole resource set for the culture once.
        /// </summary>
        public static string license_pt_availLicense_btn_activate
        {
            get
            {
                return ResourceManager.GetString("license_pt_availLicense_btn_activate", resourceCulture);
            }
        }

        public static string license_pt_availLicense_btn_addNew
        {
            get
            {
                return ResourceManager.GetString("license_pt_availLicense_btn_addNew", resourceCulture);
            }
        }

        public static string license_pt_availLicense_btn_expired
        {
            get
            {
                return ResourceManager.GetString("license_pt_availLicense_btn_expired", resourceCulture);
            }
        }

        public static string license_pt_availLicense_h_cu
        {
            get
            {
                return ResourceManager.GetString("license_pt_availLicense_h_cu", resourceCulture);
            }
        }

        public static string license_pt_availLicense_h_key
        {
            get
            {
                return ResourceManager.GetString("license_pt_availLicense_h_key", resourceCulture);
            }
        }

        public static string license_pt_availLicense_h_validUntil
        {
            get
            {
                return ResourceManager.GetString("license_pt_availLicense_h_validUntil", resourceCulture);
            }
        }

        public static string license_pt_availLicense_header
        {
            get
            {
                return ResourceManager.GetString("license_pt_availLicense_header", resourceCulture);
            }
        }

        public static string license_pt_confirm_deactivate
        {
            get
            {
                return ResourceManager.GetString("license_pt_confirm_deactivate", resourceCulture);
            }
        }

        /// <summary>
        /// The four countdown keys are plain strings. This class does no arithmetic on time spans
        /// and no composing, so building a days, hours, minutes and seconds display is left to
        /// callers.
        /// </summary>
        public static string license_pt_countdown_days
        {
            get
            {
                return ResourceManager.GetString("license_pt_countdown_days", resourceCulture);
            }
        }

        public static string license_pt_countdown_hours
        {
            get
            {
                return ResourceManager.GetString("license_pt_countdown_hours", resourceCulture);
            }
        }

        public static string license_pt_countdown_minutes
        {
            get
            {
                return ResourceManager.GetString("license_pt_countdown_minutes", resourceCulture);
            }
        }

        public static string license_pt_countdown_seconds
        {
            get
            {
                return ResourceManager.GetString("license_pt_countdown_seconds", resourceCulture);
            }
        }

        public static string license_pt_deactivationSuccess
        {
            get
            {
                return ResourceManager.GetString("license_pt_deactivationSuccess", resourceCulture);
            }
        }

        public static string license_pt_handlerError
        {
            get
            {
                return ResourceManager.GetString("license_pt_handlerError", resourceCulture);
            }
        }

        public static string license_pt_phoneRestarts
        {
            get
            {
                return ResourceManager.GetString("license_pt_phoneRestarts", resourceCulture);
            }
        }

        public static string license_pt_phoneSetInDemoMode
        {
            get
            {
                return ResourceManager.GetString("license_pt_phoneSetInDemoMode", resourceCulture);
            }
        }

        public static string license_pt_phoneSetInLiteMode
        {
            get
            {
                return ResourceManager.GetString("license_pt_phoneSetInLiteMode", resourceCulture);
            }
        }

        public static string license_pt_phoneStarts
        {
            get
            {
                return ResourceManager.GetString("license_pt_phoneStarts", resourceCulture);
            }
        }

        /// <summary>
        /// This class chooses no plural form. It returns whatever is stored under each key, and
        /// picking between singular and plural wording for a given number happens outside this
        /// class.
        /// </summary>
        public static string license_pt_pluralDays
        {
            get
            {
                return ResourceManager.GetString("license_pt_pluralDays", resourceCulture);
            }
        }

        public static string license_pt_pluralHours
        {
            get
            {
                return ResourceManager.GetString("license_pt_pluralHours", resourceCulture);
            }
        }

        public static string license_pt_pluralMinutes
        {
            get
            {
                return ResourceManager.GetString("license_pt_pluralMinutes", resourceCulture);
            }
        }

        public static string license_pt_processingRequest
        {
            get
            {
                return ResourceManager.GetString("license_pt_processingRequest", resourceCulture);
            }
        }

        public static string license_pt_reactivationSuccess
        {
            get
            {
                return ResourceManager.GetString("license_pt_reactivationSuccess", resourceCulture);
            }
        }

        /// <summary>
        /// Each variant of stopping the trial has its own key, so every message can be translated
        /// independently in each culture.
        /// </summary>
        public static string license_pt_stopTrial_startDemo
        {
            get
            {
                return ResourceManager.GetString("license_pt_stopTrial_startDemo", resourceCulture);
            }
        }

        public static string license_pt_stopTrial_startLite
        {
            get
            {
                return ResourceManager.GetString("license_pt_stopTrial_startLite", resourceCulture);
            }
        }

        public static string license_pt_trial_continue
        {
            get
            {
                return ResourceManager.GetString("license_pt_trial_continue", resourceCulture);
            }
        }

        /// <summary>
        /// There are four trial hint variants under separate keys. Which one to show is decided by
        /// the caller; this class only returns the text for the key asked for.
        /// </summary>
        public static string license_pt_trial_hint_text_disabled
        {
            get
            {
                return ResourceManager.GetString("license_pt_trial_hint_text_disabled", resourceCulture);
            }
        }

        public static string license_pt_trial_hint_text_expired
        {
            get
            {
                return ResourceManager.GetString("license_pt_trial_hint_text_expired", resourceCulture);
            }
        }

        public static string license_pt_trial_hint_text_notExpired
        {
            get
            {
                return ResourceManager.GetString("license_pt_trial_hint_text_notExpired", resourceCulture);
            }
        }

        public static string license_pt_trial_hint_text_startTrial
        {
            get
            {
                return ResourceManager.GetString("license_pt_trial_hint_text_startTrial", resourceCulture);
            }
        }

        public static string license_pt_trialActivationSuccess
        {
            get
            {
                return ResourceManager.GetString("license_pt_trialActivationSuccess", resourceCulture);
            }
        }

        public static string license_pt_trialReactivationSuccess
        {
            get
            {
                return ResourceManager.GetString("license_pt_trialReactivationSuccess", resourceCulture);
            }
        }

        /// <summary>
        /// The status keys follow the same path through ResourceManager and resourceCulture as
        /// every other property.
        /// </summary>
        public static string license_ptStatus_demo
        {
            get
            {
                return ResourceManager.GetString("license_ptStatus_demo", resourceCulture);
            }
        }

        public static string license_ptStatus_lite
        {
            get
            {
                return ResourceManager.GetString("license_ptStatus_lite", resourceCulture);
            }
        }

        public static string license_ptStatus_registered
        {
            get
            {
                return ResourceManager.GetString("license_ptStatus_registered", resourceCulture);
            }
        }

        /// <summary>
        /// This is the last key. To add a string, add the entry to the neutral resources and to
        /// each translated culture, plus a property here with the identical key literal. A typo in
        /// the literal still compiles and returns null at run time.
        /// </summary>
        public static string license_ptStatus_unregistered
        {
            get
            {
                return ResourceManager.GetString("license_ptStatus_unregistered", resourceCulture);
            }
        }
    }
}
