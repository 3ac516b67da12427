namespace Resources {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public class res_1031_classic {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal res_1031_classic() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Resources.res_1031_classic", typeof(res_1031_classic).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        public static string license_btn_activateLicense {
            get {
                return ResourceManager.GetString("license_btn_activateLicense", resourceCulture);
            }
        }
        
        public static string license_btn_startDemo {
            get {
                return ResourceManager.GetString("license_btn_startDemo", resourceCulture);
            }
        }
        
        public static string license_btn_startLite {
            get {
                return ResourceManager.GetString("license_btn_startLite", resourceCulture);
            }
        }
        
        public static string license_btn_startTrial {
            get {
                return ResourceManager.GetString("license_btn_startTrial", resourceCulture);
            }
        }
        
        public static string license_div_activateLicense {
            get {
                return ResourceManager.GetString("license_div_activateLicense", resourceCulture);
            }
        }
        
        public static string license_div_real_license_header_text {
            get {
                return ResourceManager.GetString("license_div_real_license_header_text", resourceCulture);
            }
        }
        
        public static string license_div_real_license_main_text {
            get {
                return ResourceManager.GetString("license_div_real_license_main_text", resourceCulture);
            }
        }
        
        public static string license_div_trial_license_header_text {
            get {
                return ResourceManager.GetString("license_div_trial_license_header_text", resourceCulture);
            }
        }
        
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
        
        public static string license_pt_lnk_gotoActivateTrial_continueTrial {
            get {
                return ResourceManager.GetString("license_pt_lnk_gotoActivateTrial_continueTrial", resourceCulture);
            }
        }
        
        public static string license_span_footer_buy {
            get {
                return ResourceManager.GetString("license_span_footer_buy", resourceCulture);
            }
        }
        
        public static string license_span_footer_terminate {
            get {
                return ResourceManager.GetString("license_span_footer_terminate", resourceCulture);
            }
        }
        
        public static string license_span_real_license_header_back {
            get {
                return ResourceManager.GetString("license_span_real_license_header_back", resourceCulture);
            }
        }
        
        public static string license_span_trial_license_header_back {
            get {
                return ResourceManager.GetString("license_span_trial_license_header_back", resourceCulture);
            }
        }
    }
}
