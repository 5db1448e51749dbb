// Stand-in for the ADF web controls library's client script (not served by any registry): applies the
// replies of the controls' callbacks (format at the top of Callbacks.cs).
function processCallbackResult(response, context) {
    var results = response ? JSON.parse(response) : [];
    for (var i = 0; i < results.length; i++) {
        var result = results[i], element = result.controlID ? document.getElementById(result.controlID) : null;
        switch (result.eventArg) {
            case 'javascript': (0, eval)(result.params[0]); break;
            case 'innercontent': if (element) element.innerHTML = result.params[0]; break;
            case 'outercontent': if (element) element.outerHTML = result.params[0]; break;
            case 'src': if (element) element.src = result.params[0]; break;
            case 'invoke': window[result.params[0]].apply(window, result.params.slice(1)); break;
        }
    }
}
