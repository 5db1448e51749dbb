// Stand-in for AjaxControlToolkit (not served by the registry): client side of the extenders and the tab container.
Type.registerNamespace('AjaxControlToolkit');

// Shows the popup over a background when the target is clicked; OK and Cancel hide it and run their scripts.
AjaxControlToolkit.ModalPopupBehavior = function(element) {
    AjaxControlToolkit.ModalPopupBehavior.initializeBase(this, [element]);
    this._state = null;
    this._background = null;
};
AjaxControlToolkit.ModalPopupBehavior.prototype = {
    get_state: function() { return this._state; },
    set_state: function(value) { this._state = value; },
    initialize: function() {
        AjaxControlToolkit.ModalPopupBehavior.callBaseMethod(this, 'initialize');
        $addHandler(this.get_element(), 'click', Function.createDelegate(this, function(e) { this.show(); e.preventDefault(); }));
        this._hookCloseControl(this._state.OkControlID, this._state.OnOkScript);
        this._hookCloseControl(this._state.CancelControlID, this._state.OnCancelScript);
    },
    _hookCloseControl: function(id, script) {
        var control = id ? $get(id) : null;
        if (!control) return;
        $addHandler(control, 'click', Function.createDelegate(this, function(e) {
            this.hide();
            if (script) new Function(script)();
            e.preventDefault();
        }));
    },
    // A popup shown while another is open goes over it.
    show: function() {
        var state = this._state, popup = $get(state.PopupControlID), root = document.documentElement;
        var zIndex = AjaxControlToolkit.ModalPopupBehavior._zIndex = (AjaxControlToolkit.ModalPopupBehavior._zIndex || 9998) + 2;
        if (!this._background) {
            this._background = document.createElement('div');
            this._background.className = state.BackgroundCssClass || '';
            this._background.style.cssText = 'position:fixed;left:0;top:0;width:100%;height:100%';
            document.body.appendChild(this._background);
        }
        this._background.style.display = '';
        this._background.style.zIndex = zIndex;
        popup.style.position = 'fixed';
        popup.style.zIndex = zIndex + 1;
        popup.style.display = '';
        popup.style.left = (state.X >= 0 ? state.X : Math.max(0, (root.clientWidth - popup.offsetWidth) / 2)) + 'px';
        popup.style.top = (state.Y >= 0 ? state.Y : Math.max(0, (root.clientHeight - popup.offsetHeight) / 2)) + 'px';
    },
    hide: function() {
        $get(this._state.PopupControlID).style.display = 'none';
        if (this._background) this._background.style.display = 'none';
    }
};
AjaxControlToolkit.ModalPopupBehavior.registerClass('AjaxControlToolkit.ModalPopupBehavior', Sys.UI.Behavior);

// Keeps the target at one side of the window, VerticalOffset pixels from the top or bottom edge.
AjaxControlToolkit.AlwaysVisibleControlBehavior = function(element) {
    AjaxControlToolkit.AlwaysVisibleControlBehavior.initializeBase(this, [element]);
    this._state = null;
};
AjaxControlToolkit.AlwaysVisibleControlBehavior.prototype = {
    get_state: function() { return this._state; },
    set_state: function(value) { this._state = value; },
    initialize: function() {
        AjaxControlToolkit.AlwaysVisibleControlBehavior.callBaseMethod(this, 'initialize');
        var state = this._state, style = this.get_element().style, element = this.get_element();
        style.position = 'fixed';
        if (state.HorizontalSide == 'Left') style.left = '0px';
        else if (state.HorizontalSide == 'Right') style.right = '0px';
        else { style.left = '50%'; style.marginLeft = -(element.offsetWidth / 2) + 'px'; }
        if (state.VerticalSide == 'Top') style.top = state.VerticalOffset + 'px';
        else if (state.VerticalSide == 'Bottom') style.bottom = state.VerticalOffset + 'px';
        else { style.top = '50%'; style.marginTop = -(element.offsetHeight / 2) + 'px'; }
    }
};
AjaxControlToolkit.AlwaysVisibleControlBehavior.registerClass('AjaxControlToolkit.AlwaysVisibleControlBehavior', Sys.UI.Behavior);

// A row of tabs: a click makes the tab active and raises activeTabChanged.
AjaxControlToolkit.TabContainer = function(element) {
    AjaxControlToolkit.TabContainer.initializeBase(this, [element]);
    this._tabIDs = [];
    this._activeTabIndex = 0;
};
AjaxControlToolkit.TabContainer.prototype = {
    get_tabIDs: function() { return this._tabIDs; },
    set_tabIDs: function(value) { this._tabIDs = value; },
    get_activeTabIndex: function() { return this._activeTabIndex; },
    set_activeTabIndex: function(value) {
        this._activeTabIndex = value;
        if (!this.get_isInitialized()) return;
        this._showActiveTab();
        var handler = this.get_events().getHandler('activeTabChanged');
        if (handler) handler(this, Sys.EventArgs.Empty);
    },
    add_activeTabChanged: function(handler) { this.get_events().addHandler('activeTabChanged', handler); },
    remove_activeTabChanged: function(handler) { this.get_events().removeHandler('activeTabChanged', handler); },
    initialize: function() {
        AjaxControlToolkit.TabContainer.callBaseMethod(this, 'initialize');
        for (var i = 0; i < this._tabIDs.length; i++)
            $addHandler($get(this._tabIDs[i]), 'click', this._tabClickHandler(i));
        this._showActiveTab();
    },
    _tabClickHandler: function(index) {
        return Function.createDelegate(this, function() { this.set_activeTabIndex(index); });
    },
    _showActiveTab: function() {
        // Each tab sits in outer and inner spans inside the span that carries the active class.
        for (var i = 0; i < this._tabIDs.length; i++)
            $get(this._tabIDs[i]).parentNode.parentNode.parentNode.className = (i == this._activeTabIndex) ? 'ajax__tab_active' : '';
    }
};
AjaxControlToolkit.TabContainer.registerClass('AjaxControlToolkit.TabContainer', Sys.UI.Control);

if (typeof(Sys) !== 'undefined') Sys.Application.notifyScriptLoaded();
