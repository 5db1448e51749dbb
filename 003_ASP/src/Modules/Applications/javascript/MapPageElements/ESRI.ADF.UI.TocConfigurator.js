// Client side of TocConfigurator (TocConfigurator.cs): the check box that lets users turn layers on and off
// (allowLayersToggling) and the choice of layer symbology, a tree view or a plain tree (tocTypeChanged).
Type.registerNamespace('ESRI.ADF.UI');

ESRI.ADF.UI.TocConfigurator = function(element) {
    ESRI.ADF.UI.TocConfigurator.initializeBase(this, [element]);
};

ESRI.ADF.UI.TocConfigurator.prototype = {
    get_callbackFunctionString: function() { return this._callbackFunctionString; },
    set_callbackFunctionString: function(value) { this._callbackFunctionString = value; },
    get_useLayerSymbologyID: function() { return this._useLayerSymbologyID; },
    set_useLayerSymbologyID: function(value) { this._useLayerSymbologyID = value; },
    get_rdoYesLayerSymbologyID: function() { return this._rdoYesLayerSymbologyID; },
    set_rdoYesLayerSymbologyID: function(value) { this._rdoYesLayerSymbologyID = value; },
    get_rdoNoLayerSymbologyID: function() { return this._rdoNoLayerSymbologyID; },
    set_rdoNoLayerSymbologyID: function(value) { this._rdoNoLayerSymbologyID = value; },
    get_tocInstance: function() { return this._tocInstance; },
    set_tocInstance: function(value) { this._tocInstance = value; },
    get_defaultTocRepresentation: function() { return this._defaultTocRepresentation; },
    set_defaultTocRepresentation: function(value) { this._defaultTocRepresentation = value; },

    initialize: function() {
        ESRI.ADF.UI.TocConfigurator.callBaseMethod(this, 'initialize');
        var toc = this._tocInstance || this._defaultTocRepresentation, toggle = $get(this._useLayerSymbologyID);
        var yes = $get(this._rdoYesLayerSymbologyID), no = $get(this._rdoNoLayerSymbologyID);
        toggle.checked = toc.ShowLayerCheckBoxes;
        // TocType: 0 a tree of layers with their symbols (HtmlTree), 1 a plain tree (TreeView)
        yes.checked = toc.TocType == 0;
        no.checked = toc.TocType != 0;
        $addHandler(toggle, 'click', Function.createDelegate(this, function() {
            this._callback('EventArg=allowLayersToggling&ShowLayerCheckBoxes=' + toggle.checked);
        }));
        $addHandler(yes, 'click', Function.createDelegate(this, function() { this._callback('EventArg=tocTypeChanged&TocType=0'); }));
        $addHandler(no, 'click', Function.createDelegate(this, function() { this._callback('EventArg=tocTypeChanged&TocType=1'); }));
    },

    _callback: function(argument) {
        new Function('argument', 'var context=null;' + this._callbackFunctionString)(argument);
    }
};
ESRI.ADF.UI.TocConfigurator.registerClass('ESRI.ADF.UI.TocConfigurator', Sys.UI.Control);

if (typeof(Sys) !== 'undefined') Sys.Application.notifyScriptLoaded();
