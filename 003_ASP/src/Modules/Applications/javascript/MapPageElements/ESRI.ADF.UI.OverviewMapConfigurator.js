// Client side of OverviewMapConfigurator (OverviewMapConfigurator.cs): the overview map's layer, one of the
// map's services (its list is fetched when the configurator is created: getOverviewMapResources) or a
// separate one picked in the services browser, its image format and its mode (static or interactive). Each
// change goes to the server (ovMapResourceChanged, mapResourceImageTypeChanged, ovMapModeChanged).
Type.registerNamespace('ESRI.ADF.UI');

ESRI.ADF.UI.OverviewMapConfigurator = function(element) {
    ESRI.ADF.UI.OverviewMapConfigurator.initializeBase(this, [element]);
    this._ids = {};
};

ESRI.ADF.UI.OverviewMapConfigurator.prototype = {
    get_callbackFunctionString: function() { return this._callbackFunctionString; },
    set_callbackFunctionString: function(value) { this._callbackFunctionString = value; },
    get_ids: function() { return this._ids; },
    set_ids: function(value) { this._ids = value; },
    get_overviewMapInstance: function() { return this._overviewMapInstance; },
    set_overviewMapInstance: function(value) { this._overviewMapInstance = value; },
    get_defaultOverviewMapRepresentation: function() { return this._defaultOverviewMapRepresentation; },
    set_defaultOverviewMapRepresentation: function(value) { this._defaultOverviewMapRepresentation = value; },

    _get: function(name) { return $get(this._ids[name]); },

    initialize: function() {
        ESRI.ADF.UI.OverviewMapConfigurator.callBaseMethod(this, 'initialize');
        var ovMap = this._overviewMapInstance || this._defaultOverviewMapRepresentation;
        this._get('rdoStaticMode').checked = ovMap.StaticMode;
        this._get('rdoInteractiveMode').checked = !ovMap.StaticMode;
        var on = Function.createDelegate(this, function(name, eventName, handler) {
            $addHandler(this._get(name), eventName, Function.createDelegate(this, handler));
        });
        on('ovMapResourcesList', 'change', function() { this._resourceChanged(true); });
        on('rdoUseResourceFromMap', 'click', function() { this._resourceChanged(true); });
        on('rdoUseSeperateResource', 'click', function() { if (this._get('txtSeperateResourceName').value) this._resourceChanged(false); });
        on('imgShowServicesBrowser', 'click', function() { showDataSourceDiscoveryModalDialog(); });
        on('imageFormats', 'change', function() {
            this._callback('EventArg=mapResourceImageTypeChanged&imageFormat=' + this._get('imageFormats').value +
                           '&selectedOvMapResourceName=' + this._selectedResourceName());
        });
        on('rdoStaticMode', 'click', function() { this._callback('EventArg=ovMapModeChanged&useStaticMode=true'); });
        on('rdoInteractiveMode', 'click', function() { this._callback('EventArg=ovMapModeChanged&useStaticMode=false'); });
        this._callback('EventArg=getOverviewMapResources');
    },

    _selectedResourceName: function() {
        return this._get('rdoUseResourceFromMap').checked ? this._get('ovMapResourcesList').value : this._get('txtSeperateResourceName').value;
    },

    _resourceChanged: function(fromMap) {
        this._get('rdoUseResourceFromMap').checked = fromMap;
        this._get('rdoUseSeperateResource').checked = !fromMap;
        this._callback('EventArg=ovMapResourceChanged&useResourceFromMap=' + fromMap + '&ovMapResourceName=' + this._selectedResourceName());
    },

    // Reply of getOverviewMapResources: the map's services, the one in use, whether it is one of them, its format.
    _loadOverviewMapResourcesList: function(names, selected, fromMap, imageFormat) {
        var list = this._get('ovMapResourcesList');
        list.options.length = 0;
        for (var i = 0; i < names.length; i++) list.options.add(new Option(names[i], names[i]));
        if (fromMap) list.value = selected || names[0];
        else this._get('txtSeperateResourceName').value = selected;
        this._get('rdoUseResourceFromMap').checked = fromMap;
        this._get('rdoUseSeperateResource').checked = !fromMap;
        if (imageFormat) this._get('imageFormats').value = imageFormat;
    },

    // A separate service picked in the services browser (the step's ServicePicked handler).
    _onSeperateMapResourcePicked: function(name) {
        this._get('txtSeperateResourceName').value = name;
        this._get('rdoUseResourceFromMap').checked = false;
        this._get('rdoUseSeperateResource').checked = true;
    },

    _closeServicesBrowserDialog: function() {
        hideDataSourceDiscoveryModalDialog();
    },

    _callback: function(argument) {
        new Function('argument', 'var context=null;' + this._callbackFunctionString)(argument);
    }
};
ESRI.ADF.UI.OverviewMapConfigurator.registerClass('ESRI.ADF.UI.OverviewMapConfigurator', Sys.UI.Control);

if (typeof(Sys) !== 'undefined') Sys.Application.notifyScriptLoaded();
