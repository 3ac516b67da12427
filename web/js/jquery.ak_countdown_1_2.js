/* Trial countdown: init($element, cssClass, runFor, days, hours, minutes, seconds) takes each unit's label with {0}
   for its number; once started it counts for runFor seconds, then stands. */
var _fn_ak_countdown = (function () {
    var $element, runSeconds, labels, date, timer;

    function show() {
        var s = Math.max(0, Math.floor((date - new Date()) / 1000));
        var units = [Math.floor(s / 86400), Math.floor(s / 3600) % 24, Math.floor(s / 60) % 60, s % 60];
        $element.html($.map(units, function (n, i) { return '<span>' + labels[i].replace('{0}', n) + '</span>'; }).join(' '));
        return s;
    }

    return {
        init: function ($el, cssClass, runFor, days, hours, minutes, seconds) {
            $element = $el.addClass(cssClass);
            runSeconds = runFor;
            labels = [days, hours, minutes, seconds];
        },
        /** The end, month 1 to 12 as the server writes it. */
        set_date: function (year, month, day, hour, minute, second) {
            date = new Date(year, month - 1, day, hour, minute, second);
        },
        /** Shows the time left and counts it down each second for runFor seconds or until it runs out. */
        start: function () {
            var left = runSeconds;
            clearInterval(timer);
            if (show()) timer = setInterval(function () { if (!show() || --left <= 0) clearInterval(timer); }, 1000);
        }
    };
})();
