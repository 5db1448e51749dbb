// The wizard's Layers step (SelectLayersStep.aspx): the map services of the application (added through the
// data source discovery dialog, removed, ordered, their properties and layer formats edited), the primary
// map service and the initial extent set on a preview map. The callback buttons read the globals below.
var g_selectedLayerName = '';
var g_isLayerSelected = false;
var g_isSubLayerSelected = false;
var g_primaryMapResource = '';
var g_minX = '', g_minY = '', g_maxX = '', g_maxY = '';
var g_layerFormatJSON = '';

// The properties panel of the selected service, the layer format editor of the selected layer, and the
// step's messages; the page sets the texts and the two editors' client ids.
var MapResourcesUIManager = {
    MapServiceRequiredMessage: '',
    DefaultTextString: '',
    ConfirmDeleteHost: '',
    MapServicePropertiesEditorClientID: '',
    LayerDefinitionEditorClientID: '',
    SetInitialExtentHeader: '',
    MapPreviewHeader: '',
    CancelButtonText: '',
    CloseButtonText: '',
    _layerFormat: null,

    _showPanel: function(id) {
        var panels = ['MapServicesPropertiesPanel', 'LayerDefinitionEditorPanel', 'NoPropertiesForLayerPanel'];
        for (var i = 0; i < panels.length; i++) {
            var panel = $get(panels[i]);
            if (panel) panel.style.display = panels[i] == id ? '' : 'none';
        }
    },

    DisplayPropertiesForMapService: function(properties) {
        this._layerFormat = null;
        this._showPanel('MapServicesPropertiesPanel');
        var panel = $find(this.MapServicePropertiesEditorClientID);
        if (panel) panel.set_properties(properties);
    },

    // A layer's format: title, contents and fields (LayerFormat.ToJson).
    DisplayLayerFormatEditor: function(layerFormat) {
        this._layerFormat = layerFormat;
        this._showPanel('LayerDefinitionEditorPanel');
        $get(this.LayerDefinitionEditorClientID + '_title').value = layerFormat.title || '';
        $get(this.LayerDefinitionEditorClientID + '_contents').value = layerFormat.contents || '';
    },

    DisplayNoPropertiesForLayerPanel: function() {
        this._layerFormat = null;
        this._showPanel('NoPropertiesForLayerPanel');
    },

    // The layer format as edited, or '' when no layer's format shows.
    _editedLayerFormatJSON: function() {
        if (!this._layerFormat) return '';
        this._layerFormat.title = $get(this.LayerDefinitionEditorClientID + '_title').value;
        this._layerFormat.contents = $get(this.LayerDefinitionEditorClientID + '_contents').value;
        return Sys.Serialization.JavaScriptSerializer.serialize(this._layerFormat).replace(/&/g, '__amp__');
    },

    _showMapResourcesRequiredError: function(doc) {
        this.ClearMapResourcesRequiredError(doc);
        var message = doc.getElementById('NoLayersSelectedMsg').appendChild(doc.createElement('div'));
        message.id = 'MapResourcesRequiredError';
        message.className = 'error-msg';
        message.appendChild(doc.createTextNode(this.MapServiceRequiredMessage));
    },

    ClearMapResourcesRequiredError: function(doc) {
        var message = doc.getElementById('MapResourcesRequiredError');
        if (message) message.parentNode.removeChild(message);
    }
};

window.addEventListener('load', function() { MapResourcesUIManager._showPanel(null); });

function showHideNoLayersSelectedMessage(hasLayers) {
    $get('NoLayersSelectedMsg').style.display = hasLayers ? 'none' : '';
    $get('SelectedServicesSection').style.display = hasLayers ? '' : 'none';
}

function showServiceAddedMessage(message) {
    _setBrowserMessage('statusLabel', '');
    _setBrowserMessage('lblMessage', message);
    NotifyWizardOfDataSourceChange();
}

// The primary map service list follows the services added, removed and renamed.
function onMapResourceAdded(name) {
    var list = $get('lstPrimaryMapResources');
    list.options.add(new Option(name, name));
    MapResourcesUIManager.ClearMapResourcesRequiredError(document);
}

function onMapResourceRemoved(name) {
    var list = $get('lstPrimaryMapResources');
    for (var i = list.options.length - 1; i >= 0; i--)
        if (list.options[i].value == name) list.remove(i);
    if (!list.options.length) showHideNoLayersSelectedMessage(false);
    MapResourcesUIManager._showPanel(null);
}

function RenameMapResource(oldName, newName) {
    var list = $get('lstPrimaryMapResources');
    for (var i = 0; i < list.options.length; i++)
        if (list.options[i].value == oldName) list.options[i] = new Option(newName, newName, false, list.options[i].selected);
}

function SetPrimaryMapResource(list) {
    g_primaryMapResource = list.value;
    $get('btnSetPrimaryMapResource').click();
}

function ShowCoOrdinateSystemChangedWarningMessage() {
    if (top.ManagerApplication) top.ManagerApplication.IsDisplayingModalPopup = true;
    $get('btnLaunchCoOrdinateSystemWarning').click();
}

// Remove: a service after the user confirms; a layer inside a service can't be removed.
function doRemoveMapService() {
    if (g_isLayerSelected) {
        if (top.ManagerApplication) top.ManagerApplication.IsDisplayingModalPopup = true;
        $get('btnLaunchConfirmDeleteLayer').click();
    } else if (g_isSubLayerSelected) {
        if (top.ManagerApplication) top.ManagerApplication.IsDisplayingModalPopup = true;
        $get('btnLaunchNoRemoveSubLayerMsg').click();
    }
    return false;
}

function doRemoveLayer() {
    if (top.ManagerApplication) top.ManagerApplication.StopModalPopUp();
    $get('btnDelete').click();
}

// Initial extent: the default one, or one set on the preview map.
function OnDefaultExtentClick() {
    $get('btnInitialExtentMapLaunch').disabled = true;
    $get('btnClearMapExtent').click();
}

function OnCustomExtentClick() {
    $get('btnInitialExtentMapLaunch').disabled = false;
    ShowMapPreviewPanel('initial');
}

function doShowPreview() {
    ShowMapPreviewPanel('preview');
    return false;
}

// The preview map dialog, to look at the map ('preview') or to set the initial extent ('initial').
function ShowMapPreviewPanel(mode) {
    var initial = mode == 'initial';
    $get('btnSetMapExtent').style.display = initial ? '' : 'none';
    $get('btnClose').value = initial ? MapResourcesUIManager.CancelButtonText : MapResourcesUIManager.CloseButtonText;
    $get('LeftCoOrdinateRow').style.display = $get('RightCoOrdinateRow').style.display = initial ? '' : 'none';
    $get('lblRefreshingMap').style.display = '';
    var header = $get('MapPreviewHeader');
    if (header) header.innerHTML = initial ? MapResourcesUIManager.SetInitialExtentHeader : MapResourcesUIManager.MapPreviewHeader;
    if (top.ManagerApplication) top.ManagerApplication.IsDisplayingModalPopup = true;
    $get('btnLaunchMapDialog').click();
    $get('btnDisplayPreviewMap').click();
}

// Reply of btnDisplayPreviewMap: the map shows its extent ("xmin,ymin,xmax,ymax" on the map element).
function DisplayPreviewMap() {
    $get('lblRefreshingMap').style.display = 'none';
    var extent = ($get('Map2').getAttribute('data-extent') || '').split(',');
    if (extent.length == 4) _setExtent(extent[0], extent[1], extent[2], extent[3]);
}

function _setExtent(minX, minY, maxX, maxY) {
    $get('txtLeftX').value = minX;
    $get('txtLeftY').value = minY;
    $get('txtRightX').value = maxX;
    $get('txtRightY').value = maxY;
}

// Zooming halves or doubles the extent about its centre; the map is drawn for it.
function _zoom(factor) {
    var minX = parseFloat($get('txtLeftX').value), minY = parseFloat($get('txtLeftY').value);
    var maxX = parseFloat($get('txtRightX').value), maxY = parseFloat($get('txtRightY').value);
    if (isNaN(minX + minY + maxX + maxY)) return;
    var cx = (minX + maxX) / 2, cy = (minY + maxY) / 2, dx = (maxX - minX) * factor / 2, dy = (maxY - minY) * factor / 2;
    _setExtent(cx - dx, cy - dy, cx + dx, cy + dy);
    Map_setExtent('Map2', cx - dx, cy - dy, cx + dx, cy + dy);
}

function ZoomIn() { _zoom(0.5); }
function ZoomOut() { _zoom(2); }

function SetMapExtent() {
    g_minX = $get('txtLeftX').value;
    g_minY = $get('txtLeftY').value;
    g_maxX = $get('txtRightX').value;
    g_maxY = $get('txtRightY').value;
    $get('btnSetMapCustomExtent').click();
}

function OnSetMapExtentSuccess() {
    $find('LaunchMapPreviewModalPopupExtender').hide();
    if (top.ManagerApplication) top.ManagerApplication.StopModalPopUp();
}

// Next: the application needs a map service.
function ValidateMapResources() {
    PageMethods.HasAtleastOneLayer(String(Math.random()), function(hasLayer) {
        if (hasLayer) parent.ApplicationBuilderWizard.NextWizardStep('SelectLayersStep');
        else MapResourcesUIManager._showMapResourcesRequiredError(document);
    });
}

// Finish: the layer format being edited is saved first.
function SaveLayerFormatEditorContentsBeforeFinish() {
    g_layerFormatJSON = MapResourcesUIManager._editedLayerFormatJSON();
    $get('btnSaveLayerFormatBeforeFinish').click();
}

function FinishWizardAfterLayerFormatSave() {
    parent.ApplicationBuilderWizard.FinishWizard();
}
