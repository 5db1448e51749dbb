// Client side of MapCopyrightTextConfigurator (MapCopyrightTextConfigurator.cs): a change of the label or the
// description text goes to the server (labelTextChanged, descriptionTextChanged; '&' sent as __amp__).
Type.registerNamespace('ESRI.ADF.UI');

ESRI.ADF.UI.MapCopyrightTextConfigurator = function(element) {
    ESRI.ADF.UI.MapCopyrightTextConfigurator.initializeBase(this, [element]);
};

ESRI.ADF.UI.MapCopyrightTextConfigurator.prototype = {
    get_callbackFunctionString: function() { return this._callbackFunctionString; },
    set_callbackFunctionString: function(value) { this._callbackFunctionString = value; },
    get_txtLabelTextID: function() { return this._txtLabelTextID; },
    set_txtLabelTextID: function(value) { this._txtLabelTextID = value; },
    get_txtDescriptionTextID: function() { return this._txtDescriptionTextID; },
    set_txtDescriptionTextID: function(value) { this._txtDescriptionTextID = value; },
    get_mapCopyrightInstance: function() { return this._mapCopyrightInstance; },
    set_mapCopyrightInstance: function(value) { this._mapCopyrightInstance = value; },
    get_mapCopyrightDefaultRepresentation: function() { return this._mapCopyrightDefaultRepresentation; },
    set_mapCopyrightDefaultRepresentation: function(value) { this._mapCopyrightDefaultRepresentation = value; },

    initialize: function() {
        ESRI.ADF.UI.MapCopyrightTextConfigurator.callBaseMethod(this, 'initialize');
        this._hook(this._txtLabelTextID, 'labelTextChanged');
        this._hook(this._txtDescriptionTextID, 'descriptionTextChanged');
    },

    _hook: function(id, eventArg) {
        var box = $get(id);
        $addHandler(box, 'change', Function.createDelegate(this, function() {
            this._callback('EventArg=' + eventArg + '&text=' + box.value.replace(/&/g, '__amp__'));
        }));
    },

    _callback: function(argument) {
        new Function('argument', 'var context=null;' + this._callbackFunctionString)(argument);
    }
};
ESRI.ADF.UI.MapCopyrightTextConfigurator.registerClass('ESRI.ADF.UI.MapCopyrightTextConfigurator', Sys.UI.Control);

if (typeof(Sys) !== 'undefined') Sys.Application.notifyScriptLoaded();
