// The home page (Default.aspx): its module menu, the frame that shows the module pages, the help popup and
// the server status. The module pages reach it as top.ManagerApplication.
var ManagerApplication = {
    BaseURL: '/',
    IsSOMStatusPollingEnabled: false,
    SOMStatusPollInterval: -1,
    IsSOMOnline: false,
    IsDisplayingModalPopup: false,
    _modules: [],
    _helpTopics: [],
    _helpFileLocation: '',
    _selectedModuleId: 'Home',
    _highlighted: null,
    _title: '',

    // Keeps what the page serialized: the user's modules (with their menu items and help topics), the
    // application's help topics, the help file, the module to open and the logo.
    LoadConfiguration: function(modules, helpTopics, helpFileLocation, selectedModuleId, logoImageUrl) {
        this._modules = modules || [];
        this._helpTopics = helpTopics || [];
        this._helpFileLocation = helpFileLocation;
        this._selectedModuleId = selectedModuleId;
        this._logoImageUrl = logoImageUrl;
        this._title = document.title;
    },

    OnPageLoad: function() {
        var help = $get('ShowHelpLink');
        if (help) $addHandler(help, 'click', function() { ManagerApplication._showHelp(); });
        if (ManagerApplication._selectedModuleId != 'Home')
            ManagerApplication.AccordionPane_OnClick(ManagerApplication._selectedModuleId);
        if (ManagerApplication.IsSOMStatusPollingEnabled && $get('btnPollSOMForStatus'))
            window.setInterval(function() { $get('btnPollSOMForStatus').click(); }, Math.max(ManagerApplication.SOMStatusPollInterval, 1000));
    },

    // Opens the menu of the module whose header was clicked and closes the others.
    AccordionPane_OnClick: function(moduleId) {
        for (var i = 0; i < this._modules.length; i++) {
            var content = $get(this._modules[i].ID + '_content');
            if (content) content.style.display = (this._modules[i].ID == moduleId) ? '' : 'none';
        }
    },

    _findModule: function(moduleId) {
        for (var i = 0; i < this._modules.length; i++)
            if (this._modules[i].ID == moduleId) return this._modules[i];
        return null;
    },

    _findMenuItem: function(module, menuItemId) {
        var items = module ? module.MenuItems : [];
        for (var i = 0; i < items.length; i++)
            if (items[i].ID == menuItemId) return items[i];
        return null;
    },

    // Shows the menu item's page in the content frame; items that need the GIS server wait for it.
    LoadPageForMenuItem: function(moduleId, menuItemId) {
        var module = this._findModule(moduleId), item = this._findMenuItem(module, menuItemId);
        if (!item || (item.SOMDependent && !this.IsSOMOnline)) return;
        var path = module.PathFromRoot.replace(/^\//, '') + '/' + item.PageToLoad;
        frames['ContentFrame'].location.href = this.BaseURL.replace(/\/?$/, '/') + path;
        this.HighlightMenuItem(moduleId, menuItemId);
    },

    // Marks the menu item of the page being shown (the module pages call it when they load).
    HighlightMenuItem: function(moduleId, menuItemId) {
        if (this._highlighted) Sys.UI.DomElement.removeCssClass(this._highlighted, 'selectedItem');
        this._highlighted = $get('MenuItem_' + moduleId + '_' + menuItemId);
        if (this._highlighted) Sys.UI.DomElement.addCssClass(this._highlighted, 'selectedItem');
        this._selectedModuleId = moduleId;
        this.AccordionPane_OnClick(moduleId);
    },

    // Ends the modal state of the home page (the module pages call it when they load).
    StopModalPopUp: function() {
        this.IsDisplayingModalPopup = false;
    },

    SetPageTitle: function(title) {
        document.title = title ? this._title + ' - ' + title : this._title;
    },

    SetSOMServerStatus: function(text) {
        var status = $get('SOMServerStatus');
        if (status) status.innerHTML = text;
    },

    SetSOMStartTime: function(text) {
        var start = $get('SOMStartTime');
        if (start) start.innerHTML = text;
    },

    // Reply of the status poll (btnPollSOMForStatus).
    On_SOMStatusMessageRecieved: function(isOnline, statusText, startTime) {
        this.IsSOMOnline = isOnline;
        this.SetSOMServerStatus(statusText);
        this.SetSOMStartTime(startTime);
    },

    // The help popup lists the topics of the module being shown (the application's on the home page).
    _showHelp: function() {
        var shown = $get('HelpTopics_Module_' + this._selectedModuleId) ? this._selectedModuleId : 'Home';
        var section = $get('HelpTopicsPanel').getElementsByTagName('div');
        for (var i = 0; i < section.length; i++)
            if (section[i].id.indexOf('HelpTopics_Module_') == 0)
                section[i].style.display = (section[i].id == 'HelpTopics_Module_' + shown) ? '' : 'none';
        $find('HelpTopicsPopup').show();
    },

    HideHelp: function() {
        var popup = $find('HelpTopicsPopup');
        if (popup) popup.hide();
        this._restoreSelectElementsForIE();
    },

    // Internet Explorer 6 draws select boxes over popups; other browsers have nothing to restore.
    _restoreSelectElementsForIE: function() {
    },

    // Opens a help topic (a file next to the help file) in a new window; no topic opens the help file.
    _showHelpTopic: function(topicUrl) {
        var location = this._helpFileLocation;
        if (topicUrl) location = location.substring(0, location.lastIndexOf('/') + 1) + topicUrl;
        window.open(location, 'ManagerHelp');
    },

    _showHelpTopicByTopicId: function(topicId) {
        var topics = this._helpTopics.slice(0);
        for (var i = 0; i < this._modules.length; i++)
            topics = topics.concat(this._modules[i].HelpTopics || []);
        for (var j = 0; j < topics.length; j++)
            if (topics[j].TopicID == topicId) { this._showHelpTopic(topics[j].HelpLinkUrl); return; }
        this._showHelpTopic();
    }
};
