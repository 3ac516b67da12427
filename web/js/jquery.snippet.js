/* Stands for the jQuery.Snippet highlighter plugin, which the npm registry doesn't hold:
   $(elements).snippet('xml', { style: name }) colours the tags, attribute names and values of each element's XML text
   and marks the element with the class snippet-<name>, which css/jquery.snippet.css colours. */
(function ($) {
    $.fn.snippet = function (language, options) {
        var style = 'snippet snippet-' + ((options && options.style) || 'default');
        return this.each(function () {
            var html = $('<div/>').text($(this).text()).html();
            if (language == 'xml') html = html.replace(/(&lt;\/?)([\w:.-]+)((?:\s+[\w:.-]+="[^"]*")*)(\s*\/?&gt;)/g, function (m, open, name, attributes, close) {
                return '<span class="sn-tag">' + open + name + '</span>' +
                    attributes.replace(/([\w:.-]+)=("[^"]*")/g, '<span class="sn-attribute">$1</span>=<span class="sn-value">$2</span>') +
                    '<span class="sn-tag">' + close + '</span>';
            });
            $(this).addClass(style).html(html);
        });
    };
})(jQuery);
