// Client side of PropertyPanel (PropertyPanel.cs): shows its properties (Property.GetAsJSON: a text box, a
// read-only value, a drop-down list, a choice among groups of properties) as label and editor rows, and
// sends each change to the server: EventArg=propertyChange with propertyID, oldValue, newValue and all
// properties as JSON.
Type.registerNamespace('ESRI.ADF.UI');

ESRI.ADF.UI.PropertyPanel = function(element) {
    ESRI.ADF.UI.PropertyPanel.initializeBase(this, [element]);
    this._callbackFunctionString = '';
    this._properties = [];
};

ESRI.ADF.UI.PropertyPanel.prototype = {
    get_callbackFunctionString: function() { return this._callbackFunctionString; },
    set_callbackFunctionString: function(value) { this._callbackFunctionString = value; },
    get_properties: function() { return this._properties; },
    // New properties redraw the panel.
    set_properties: function(value) {
        this._properties = value || [];
        if (this.get_isInitialized()) this._render();
    },

    initialize: function() {
        ESRI.ADF.UI.PropertyPanel.callBaseMethod(this, 'initialize');
        this._render();
    },

    _render: function() {
        var element = this.get_element();
        element.innerHTML = '';
        var table = element.appendChild(document.createElement('table'));
        this._renderProperties(this._properties, table);
        element.style.display = this._properties.length ? '' : 'none';
    },

    _renderProperties: function(properties, table) {
        for (var i = 0; i < properties.length; i++) {
            var property = properties[i], row = table.insertRow(-1);
            var label = row.insertCell(-1), cell = row.insertCell(-1);
            label.appendChild(document.createTextNode(property.LabelText || ''));
            label.title = cell.title = property.HelpText || '';
            this._renderEditor(property, cell);
        }
    },

    _renderEditor: function(property, cell) {
        var type = property.Type.substring(property.Type.lastIndexOf('.') + 1), editor;
        if (type == 'ReadOnlyProperty' || type == 'ComplexProperty') {
            cell.appendChild(document.createTextNode(property.TextBoxValue || ''));
            if (property.OnClickJavascriptFunction) {
                editor = cell.appendChild(document.createElement('input'));
                editor.type = 'button';
                editor.value = '...';
                editor.onclick = function() { (0, eval)(property.OnClickJavascriptFunction); };
            }
        } else if (type == 'DropDownProperty') {
            editor = cell.appendChild(document.createElement('select'));
            if (property.DropDownWidth > 0) editor.style.width = property.DropDownWidth + 'px';
            for (var i = 0; i < property.DropDownOptions.length; i++)
                editor.options.add(new Option(property.DropDownOptions[i], property.DropDownOptions[i]));
            editor.value = property.Value;
            $addHandler(editor, 'change', Function.createDelegate(this, function() {
                var old = property.Value;
                property.Value = editor.value;
                property.selectedIndex = editor.selectedIndex;
                this._change(property, old, editor.value);
            }));
        } else if (type == 'MultipleChoiceProperty') {
            var groups = property.PropertyGroups || [], name = this.get_id() + '_' + property.PropertyID;
            for (var g = 0; g < groups.length; g++) {
                var choice = cell.appendChild(document.createElement('div')), radio = choice.appendChild(document.createElement('input'));
                radio.type = 'radio';
                radio.name = name;
                radio.checked = g == property.selectedIndex;
                choice.appendChild(document.createTextNode(groups[g].label || ''));
                $addHandler(radio, 'click', Function.createDelegate(this, this._choiceHandler(property, g)));
                this._renderProperties(groups[g].properties || [], choice.appendChild(document.createElement('table')));
            }
        } else {
            editor = cell.appendChild(document.createElement('input'));
            editor.type = 'text';
            editor.value = property.TextBoxValue || '';
            $addHandler(editor, 'change', Function.createDelegate(this, function() {
                var old = property.TextBoxValue;
                property.TextBoxValue = property.Value = editor.value;
                this._change(property, old, editor.value);
            }));
        }
    },

    _choiceHandler: function(property, index) {
        return function() {
            var old = String(property.selectedIndex);
            property.selectedIndex = index;
            this._change(property, old, String(index));
        };
    },

    _change: function(property, oldValue, newValue) {
        var argument = 'EventArg=propertyChange&propertyID=' + property.PropertyID + '&oldValue=' + oldValue +
            '&newValue=' + newValue + '&properties=' + Sys.Serialization.JavaScriptSerializer.serialize(this._properties);
        new Function('argument', 'var context=null;' + this._callbackFunctionString)(argument);
    }
};

ESRI.ADF.UI.PropertyPanel.registerClass('ESRI.ADF.UI.PropertyPanel', Sys.UI.Control);

if (typeof(Sys) !== 'undefined') Sys.Application.notifyScriptLoaded();
