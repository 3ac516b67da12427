/* new Clipboard(selector): a click on a matching element copies its data-clipboard-text; .on('success' | 'error', fn)
   gets { action, text, trigger }. */
function Clipboard(selector) {
    var handlers = this.handlers = {};
    $(document).on('click', selector, function () {
        var text = $(this).attr('data-clipboard-text'), copied;
        var $area = $('<textarea/>').val(text).css({ position: 'fixed', top: 0, opacity: 0 }).appendTo('body');
        $area[0].select();
        try { copied = document.execCommand('copy'); } catch (e) { copied = false; }
        $area.remove();
        var handler = handlers[copied ? 'success' : 'error'];
        if (handler) handler({ action: 'copy', text: text, trigger: this });
    });
}

Clipboard.prototype.on = function (type, handler) {
    this.handlers[type] = handler;
    return this;
};
