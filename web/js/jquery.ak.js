/* Helpers of the licence pages: String format, the check message and button plugins, the key input filters. */

/** '{0} of {1}'.format(a, b) puts each argument in place of its {n}. */
String.prototype.format = function () {
    var args = arguments;
    return this.replace(/\{(\d+)\}/g, function (m, i) { return i < args.length ? args[i] : m; });
};

(function ($) {
    /** Shows options.html in the check element, marked by options.addClass (span_check_ok by default). */
    $.fn.AK_AjaxCheckOK = function (options) {
        var o = $.extend({ html: '', addClass: 'span_check_ok' }, options);
        return this.AK_AjaxCheckReset().addClass(o.addClass).html(o.html);
    };

    /** Shows options.html as an error; with enable_xhr the HTTP status and its text follow in brackets. */
    $.fn.AK_AjaxCheckError = function (options) {
        var o = $.extend({ html: '', enable_xhr: false, status: 0, statusText: '' }, options);
        var xhr = (o.enable_xhr && o.statusText) ? ' [{0}: {1}]'.format(o.status, o.statusText) : '';
        return this.AK_AjaxCheckOK({ html: o.html + xhr, addClass: 'span_check_error' });
    };

    /** Empties the check element and takes its OK/error mark off. */
    $.fn.AK_AjaxCheckReset = function () {
        return this.removeClass('span_check_ok span_check_error').empty();
    };

    /** Greys the button out and takes its click handlers off while its request runs. */
    $.fn.overlayButton = function () {
        return this.off('click').addClass('overlayed');
    };

    /** Gives the button back, with options.handler as its click handler. */
    $.fn.deoverlayButton = function (options) {
        return this.off('click').removeClass('overlayed').on('click', options.handler);
    };
})(jQuery);

/** Keeps letters, digits and dashes of the customer number. */
function valid_chars(input) {
    input.value = input.value.replace(/[^0-9A-Za-z-]/g, '');
}

/** Keeps hex digits and dashes of the licence key. */
function valid_hex(input) {
    input.value = input.value.replace(/[^0-9A-Fa-f-]/g, '');
}

/** Writes the licence key in upper case, in dash-separated groups of four, 20 digits at most. */
function formatLicenseString(input) {
    input.value = input.value.replace(/-/g, '').toUpperCase().substr(0, 20).replace(/(.{4})(?=.)/g, '$1-');
}
