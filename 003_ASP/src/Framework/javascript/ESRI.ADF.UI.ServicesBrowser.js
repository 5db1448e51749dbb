// Client side of ServicesBrowser (ServicesBrowser.cs): browses the GIS servers, their folders and services
// like a file dialog (contents list, address bar, back/forward/up/home/refresh, details pane), adds and
// removes servers, and picks a service with Add (okClicked). Its callbacks carry EventArg, itemValue, itemType,
// itemDisplayName, contentsDivId and generatePreview; the replies call the _methods below. Picking and
// cancelling raise resourcePicked (with doubleClick) and resourcePickCancelled.
Type.registerNamespace('ESRI.ADF.UI');

ESRI.ADF.UI.ServicesBrowser = function(element) {
    ESRI.ADF.UI.ServicesBrowser.initializeBase(this, [element]);
    this._ids = {};
    this._history = [];
    this._historyIndex = -1;
    this._selected = null;
    this._current = { value: '', type: 'Root', name: '' };
    this._previewShown = false;
};

ESRI.ADF.UI.ServicesBrowser.prototype = {
    get_callbackFunctionString: function() { return this._callbackFunctionString; },
    set_callbackFunctionString: function(value) { this._callbackFunctionString = value; },
    get_ids: function() { return this._ids; },
    set_ids: function(value) { this._ids = value; },
    get_confirmDeleteHostMsg: function() { return this._confirmDeleteHostMsg; },
    set_confirmDeleteHostMsg: function(value) { this._confirmDeleteHostMsg = value; },
    get_msgErrorConnecting: function() { return this._msgErrorConnecting; },
    set_msgErrorConnecting: function(value) { this._msgErrorConnecting = value; },
    get_msgRefreshing: function() { return this._msgRefreshing; },
    set_msgRefreshing: function(value) { this._msgRefreshing = value; },
    get_showDetailsMsg: function() { return this._showDetailsMsg; },
    set_showDetailsMsg: function(value) { this._showDetailsMsg = value; },
    get_hideDetailsMsg: function() { return this._hideDetailsMsg; },
    set_hideDetailsMsg: function(value) { this._hideDetailsMsg = value; },
    add_resourcePicked: function(handler) { this.get_events().addHandler('resourcePicked', handler); },
    add_resourcePickCancelled: function(handler) { this.get_events().addHandler('resourcePickCancelled', handler); },

    _get: function(name) { return $get(this._ids[name]); },

    initialize: function() {
        ESRI.ADF.UI.ServicesBrowser.callBaseMethod(this, 'initialize');
        var on = Function.createDelegate(this, function(name, handler) {
            var element = this._get(name);
            if (!element) return;
            element.style.cursor = 'pointer';
            $addHandler(element, 'click', Function.createDelegate(this, function(e) { e.preventDefault(); if (!element.disabled) handler.call(this); }));
        });
        on('okButton', function() {
            if (!this._selected || !this._selected.selectable) return;
            this._pickedByDoubleClick = false;
            this._send('okClicked', this._selected);
        });
        on('cancelButton', function() { this._send('cancelClicked', this._current); });
        on('backNav', function() { this._goHistory(-1); });
        on('forwardNav', function() { this._goHistory(1); });
        on('upNav', function() { this._send('upButtonClick', this._current); });
        on('homeNav', function() { this._send('homeButtonClick', { value: '', type: 'Root', name: '' }); });
        on('refreshNav', function() { this._send('navButtonClick', this._current); });
        on('addServerButton', this._showAddDataSourcePanel);
        on('removeServerButton', function() {
            var server = this._selected && this._selected.type == 'DataSource' ? this._selected : null;
            if (server && confirm(this._confirmDeleteHostMsg)) this._send('deleteServer', server);
        });
        on('showHidePreview', function() {
            this._previewShown = !this._previewShown;
            this._get('previewSection').style.display = this._previewShown ? '' : 'none';
            this._get('showHidePreview').innerHTML = this._previewShown ? this._hideDetailsMsg : this._showDetailsMsg;
            if (this._previewShown && this._selected) this._send('generatePreview', this._selected);
        });
        on('AddressBarPlaceholder', function() {
            var tree = this._get('explorerTreePanel');
            tree.style.display = tree.style.display == 'none' ? '' : 'none';
        });
        var types = this._get('dataSourceTypes');
        if (types) $addHandler(types, 'change', Function.createDelegate(this, this._showDefinerOfSelectedType));
        this._get('showHidePreview').innerHTML = this._showDetailsMsg;
    },

    // A callback for an item; while it runs the progress image shows. after runs once its reply is applied.
    _send: function(eventArg, item, after) {
        var encode = function(text) { return String(text || '').replace(/&/g, '__amp__'); };
        this._get('progressImage').style.display = '';
        var argument = 'EventArg=' + eventArg + '&itemValue=' + encode(item.value) + '&itemType=' + item.type +
            '&itemDisplayName=' + encode(item.name) + '&contentsDivId=' + this._ids.contentsDiv + '&generatePreview=' + this._previewShown;
        new Function('argument', 'context', this._callbackFunctionString)(argument, after || null);
    },

    _itemOf: function(div) {
        return { value: div.getAttribute('itemValue'), type: div.getAttribute('itemType'), name: div.getAttribute('itemDisplayName'),
                 selectable: div.getAttribute('itemSelectable') == 'true', element: div };
    },

    _onBrowserItemSingleClick: function(div) {
        if (this._selected && this._selected.element) {
            this._selected.element.className = '';
            this._selected.element.style.backgroundColor = '';
        }
        this._selected = this._itemOf(div);
        div.className = 'selectedItem';
        this._get('okButton').disabled = !this._selected.selectable;
        this._setEnabled('removeServerButton', this._selected.type == 'DataSource');
        if (this._previewShown) this._send('generatePreview', this._selected);
    },

    // A server or folder opens; a service is picked.
    _onBrowserItemDoubleClick: function(div) {
        var item = this._itemOf(div);
        if (item.selectable) {
            this._selected = item;
            this._pickedByDoubleClick = true;
            this._send('okClicked', item);
        } else {
            this._send('browserItemDblClick', item);
        }
    },

    _onResourceNodeDoubleClick: function() {
        if (!this._selected || !this._selected.selectable) return;
        this._pickedByDoubleClick = true;
        this._send('okClicked', this._selected);
    },

    _setEnabled: function(name, enabled) {
        var element = this._get(name);
        if (!element) return;
        if (enabled) element.removeAttribute('disabled');
        else element.setAttribute('disabled', 'disabled');
        element.style.cursor = enabled ? 'pointer' : 'default';
    },

    _hideProgressBar: function() {
        this._get('progressImage').style.display = 'none';
    },

    // The list now shows the item's contents: it becomes the current item in the history.
    _addItemToHistory: function(value, type, name) {
        this._history.length = this._historyIndex + 1;
        this._history.push({ value: value, type: type, name: name });
        this._historyIndex = this._history.length - 1;
        this._current = this._history[this._historyIndex];
        this._selected = null;
        this._get('okButton').disabled = true;
        this._setEnabled('backNav', this._historyIndex > 0);
        this._setEnabled('forwardNav', false);
    },

    _goHistory: function(step) {
        var index = this._historyIndex + step;
        if (index < 0 || index >= this._history.length) return;
        this._historyIndex = index;
        this._current = this._history[index];
        this._setEnabled('backNav', index > 0);
        this._setEnabled('forwardNav', index < this._history.length - 1);
        this._send('navButtonClick', this._current);
    },

    _updateAddressBar: function(disableButtons, html) {
        this._hideProgressBar();
        this._get('AddressBarPlaceholder').innerHTML = html;
        this._get('explorerTreePanel').style.display = 'none';
        this._setEnabled('upNav', this._current.type != 'Root');
        if (disableButtons) this._setEnabled('removeServerButton', false);
    },

    // A server that can't be reached: the user may remove it.
    _launchDeleteDataSourceDialog: function(message) {
        this._hideProgressBar();
        if (confirm(message)) this._send('deleteServer', this._selected || this._current);
    },

    _showAddDataSourcePanel: function() {
        var panel = this._get('AddDataSourcePanel');
        this._get('lblDSDErrorMessage').innerHTML = '';
        panel.style.position = 'fixed';
        panel.style.zIndex = 10002;
        panel.style.left = '40px';
        panel.style.top = '40px';
        panel.style.display = '';
        this._showDefinerOfSelectedType();
    },

    // Each data source type has its definer in a panel "<browser>_dataSourceTypePanel_<type>".
    _showDefinerOfSelectedType: function() {
        var types = this._get('dataSourceTypes');
        for (var i = 0; i < types.options.length; i++) {
            var panel = $get(this.get_id() + '_dataSourceTypePanel_' + types.options[i].text);
            if (panel) panel.style.display = i == types.selectedIndex ? '' : 'none';
        }
    },

    _displayConnectionStatus: function(message) {
        this._hideProgressBar();
        this._get('lblDSDErrorMessage').innerHTML = '';
        this._get('lblDSDErrorMessage').appendChild(document.createTextNode(message));
    },

    _closeDataSourceDefinerDialogWindow: function() {
        this._hideProgressBar();
        this._get('AddDataSourcePanel').style.display = 'none';
    },

    // The event's argument tells whether the service was picked with a double click.
    _raiseResourcePickedOnClient: function() {
        this._hideProgressBar();
        var handler = this.get_events().getHandler('resourcePicked');
        if (handler) handler(this, { doubleClick: !!this._pickedByDoubleClick });
    },

    _raiseResourcePickCancelledOnClient: function() {
        this._hideProgressBar();
        var handler = this.get_events().getHandler('resourcePickCancelled');
        if (handler) handler(this, Sys.EventArgs.Empty);
    },

    // Forgets the servers it knows; the server reads them again (after another step changed them).
    reset: function() {
        this._history = [];
        this._historyIndex = -1;
        var home = { value: '', type: 'Root', name: '' };
        this._send('reset', home, Function.createDelegate(this, function() { this._send('homeButtonClick', home); }));
    }
};

ESRI.ADF.UI.ServicesBrowser.registerClass('ESRI.ADF.UI.ServicesBrowser', Sys.UI.Control);

if (typeof(Sys) !== 'undefined') Sys.Application.notifyScriptLoaded();
