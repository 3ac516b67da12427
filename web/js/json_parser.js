/* JSON.stringify, with which the pages send form_data, for a browser that has no JSON object of its own. */
window.JSON = window.JSON || {
    stringify: function stringify(value) {
        var type = typeof value, parts = [], key, text;
        if (value === null || (type == 'number' && !isFinite(value))) return 'null';
        if (type == 'number' || type == 'boolean') return String(value);
        if (type == 'string') return '"' + value.replace(/[\\"\u0000-\u001f\u2028\u2029]/g, function (c) {
            return '\\u' + ('000' + c.charCodeAt(0).toString(16)).slice(-4);
        }) + '"';
        if (type != 'object') return undefined;
        if (Object.prototype.toString.call(value) == '[object Array]') {
            for (key = 0; key < value.length; key++) parts.push((text = stringify(value[key])) === undefined ? 'null' : text);
            return '[' + parts.join(',') + ']';
        }
        for (key in value) {
            if (Object.prototype.hasOwnProperty.call(value, key) && (text = stringify(value[key])) !== undefined) parts.push(stringify(key) + ':' + text);
        }
        return '{' + parts.join(',') + '}';
    }
};
