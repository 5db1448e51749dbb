// Stand-in for the ADF web controls library's client script (not served by any registry): applies the
// replies of the controls' callbacks (format at the top of Callbacks.cs); a function given as the callback's
// context runs after them. They are applied after the page's callback handler has returned: a callback that
// a reply starts at once would otherwise make that handler apply the same reply again.
function processCallbackResult(response, context) {
    window.setTimeout(function() { applyCallbackResult(response, context); }, 0);
}

function applyCallbackResult(response, context) {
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
    if (typeof context == 'function') context();
}

// Loads a script by its url (Converter.ToCallbackResults sends "invoke loadScript").
function loadScript(url) {
    var script = document.createElement('script');
    script.src = url;
    document.getElementsByTagName('head')[0].appendChild(script);
}

// Map (MapControls.cs renders it): draws the map for an extent by the map's callback (data-callback); the reply
// replaces the map, whose data-extent is the extent drawn.
function Map_setExtent(id, minX, minY, maxX, maxY) {
    new Function('argument', 'var context=null;' + document.getElementById(id).getAttribute('data-callback'))('Extent=' + [minX, minY, maxX, maxY].join(','));
}

// TreeViewPlus (TreeViewPlus.cs renders it): a click on a node's text selects it or, by its click behaviour,
// opens or closes it; a click on its image opens or closes it. The tree's callback (data-callback) tells
// the server, whose reply comes to processCallbackResult. The selected node's text is marked.
document.head.appendChild(document.createElement('style')).textContent = '[data-callback] li.selected > span { background: #dde7f3; }';
document.addEventListener('click', function(e) {
    var target = e.target, node = target.parentNode;
    if (!node || node.tagName != 'LI' || !node.hasAttribute('data-click') || (target.tagName != 'SPAN' && target.tagName != 'IMG')) return;
    var tree = node.parentNode;
    while (tree && !(tree.getAttribute && tree.getAttribute('data-callback'))) tree = tree.parentNode;
    if (!tree) return;
    var children = node.getElementsByTagName('ul')[0], eventArg = 'nodeClicked';
    if (target.tagName == 'IMG' || node.getAttribute('data-click') == 'ExpandCollapse') {
        if (!children) return;
        children.style.display = children.style.display == 'none' ? '' : 'none';
        eventArg = target.tagName == 'IMG' ? (children.style.display == 'none' ? 'nodeCollapsed' : 'nodeExpanded') : eventArg;
    } else if (node.getAttribute('data-click') != 'NoClick') {
        var selected = tree.querySelectorAll('li.selected');
        for (var i = 0; i < selected.length; i++) selected[i].className = '';
        node.className = 'selected';
    }
    new Function('argument', 'var context=null;' + tree.getAttribute('data-callback'))('EventArg=' + eventArg + '&NodeID=' + node.id);
}, false);

// ColorPicker (MapControls.cs renders its text box "<id>_value"): a client component with the colour as its
// value (get_color, set_color) that raises colorChanged when the user changes it.
function ColorPicker_create(id) {
    if (!ColorPicker_create.type) {
        Type.registerNamespace('ESRI.ADF.Web.UI.WebControls');
        var type = ESRI.ADF.Web.UI.WebControls.ColorPicker = function(element) {
            type.initializeBase(this, [element]);
        };
        type.prototype = {
            _box: function() { return $get(this.get_id() + '_value'); },
            get_color: function() { return this._box().value; },
            set_color: function(value) {
                this._box().value = value;
                this._box().style.backgroundColor = /^#[0-9a-f]{8}$/i.test(value) ? '#' + value.substring(3) : value;
            },
            add_colorChanged: function(handler) { this.get_events().addHandler('colorChanged', handler); },
            initialize: function() {
                type.callBaseMethod(this, 'initialize');
                $addHandler(this._box(), 'change', Function.createDelegate(this, function() {
                    this.set_color(this.get_color());
                    var handler = this.get_events().getHandler('colorChanged');
                    if (handler) handler(this, Sys.EventArgs.Empty);
                }));
            }
        };
        type.registerClass('ESRI.ADF.Web.UI.WebControls.ColorPicker', Sys.UI.Control);
        ColorPicker_create.type = type;
    }
    $create(ColorPicker_create.type, null, null, null, $get(id));
}
