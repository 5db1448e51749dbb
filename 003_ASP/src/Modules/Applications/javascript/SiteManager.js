// Manage Web Applications (ManageWebApplications.aspx): the paged list of web applications, their details,
// context menu and dialogs. Each job is sent through the page's callback buttons, whose arguments read
// SiteManager.CurrentPageNumber, SiteManager.CurrentEditSiteID, SiteManager._isApplyingSecurity and the
// globals below; the replies call back into SiteManager.
var g_siteID = '';
var g_newname = '';
var g_templateLanguage = '';

var SiteManager = {
    CurrentPageNumber: 0,
    CurrentEditSiteID: '',
    ConfirmDeleteMessage: '',
    ConfirmRestartMessage: '',
    RefreshingSitesListMessage: '',
    BaseURL: '/',
    HasUnMigratedSites: false,
    Sites: [],
    _isApplyingSecurity: false,
    _contextSiteID: null,

    OnPageLoad: function() {
        SiteManager.GoToPage(SiteManager.CurrentPageNumber);
        if (SiteManager.HasUnMigratedSites) SiteManager._showDialog('btnMigrateApplicationsDialogLaunch');
    },

    _click: function(id) {
        $get(id).click();
    },

    // Shows a dialog through its modal popup extender (the launch button is its target).
    _showDialog: function(launchButtonId) {
        if (top.ManagerApplication) top.ManagerApplication.IsDisplayingModalPopup = true;
        SiteManager._click(launchButtonId);
    },

    _hideDialog: function(extenderId) {
        var popup = $find(extenderId);
        if (popup) popup.hide();
        if (top.ManagerApplication) top.ManagerApplication.StopModalPopUp();
    },

    _setText: function(id, text) {
        var element = $get(id);
        if (!element) return;
        element.innerHTML = '';
        element.appendChild(document.createTextNode(text));
    },

    _display: function(id, shown) {
        var element = $get(id);
        if (element) element.style.display = shown ? '' : 'none';
    },

    GoToPage: function(pageNumber) {
        SiteManager.CurrentPageNumber = pageNumber;
        SiteManager._setText('SitesListingPanel', SiteManager.RefreshingSitesListMessage);
        SiteManager._click('btnSwitchPageNumber');
    },

    ToggleSiteDetail: function(image, siteID) {
        var details = $get('SiteManager_DetailTable_' + siteID), hidden = details.style.display == 'none';
        details.style.display = hidden ? '' : 'none';
        image.src = hidden ? image.src.replace('expand', 'collapse') : image.src.replace('collapse', 'expand');
    },

    _expandDetail: function(siteID) {
        var details = $get('SiteManager_DetailTable_' + siteID);
        if (details && details.style.display == 'none') SiteManager.ToggleSiteDetail($get('SiteManager_ToggleImage_' + siteID), siteID);
    },

    // The progress dialog with one of its texts (lblVerifyingSite, lblDeletingSite).
    _showProgress: function(labelId) {
        SiteManager._display('lblVerifyingSite', labelId == 'lblVerifyingSite');
        SiteManager._display('lblDeletingSite', labelId == 'lblDeletingSite');
        SiteManager._showDialog('btnProgressBarDialogLaunch');
    },

    HideProgressBar: function() {
        SiteManager._hideDialog('ProgressBarDialogLaunch');
    },

    ShowOperationError: function(siteID, message) {
        SiteManager.HideProgressBar();
        SiteManager._setText('SiteManager_DetailInfo_' + siteID, '');
        SiteManager._setText('SiteManager_DetailError_' + siteID, message);
        SiteManager._expandDetail(siteID);
    },

    ShowOperationInfo: function(siteID, message) {
        SiteManager._setText('SiteManager_DetailError_' + siteID, '');
        SiteManager._setText('SiteManager_DetailInfo_' + siteID, message);
        SiteManager._expandDetail(siteID);
    },

    DeleteSite: function(siteID) {
        if (!confirm(SiteManager.ConfirmDeleteMessage)) return;
        g_siteID = siteID;
        SiteManager._showProgress('lblDeletingSite');
        SiteManager._click('btnDeleteSite');
    },

    RestartSite: function(siteID) {
        if (!confirm(SiteManager.ConfirmRestartMessage)) return;
        g_siteID = siteID;
        SiteManager._click('btnRestartSite');
    },

    // Rename: the name becomes a text box, and Update and Cancel take the place of the other buttons.
    _setRenaming: function(siteID, renaming) {
        SiteManager._display('SiteManager_Label_' + siteID, !renaming);
        SiteManager._display('SiteManager_TextBox_' + siteID, renaming);
        SiteManager._display('SiteManager_RenameButton_' + siteID, !renaming);
        SiteManager._display('SiteManager_CopyButton_' + siteID, !renaming);
        SiteManager._display('SiteManager_RestartButton_' + siteID, !renaming);
        SiteManager._display('SiteManager_UpdateButton_' + siteID, renaming);
        SiteManager._display('SiteManager_CancelButton_' + siteID, renaming);
    },

    RenameSite: function(siteID) {
        SiteManager._setRenaming(siteID, true);
        var box = $get('SiteManager_TextBox_' + siteID);
        box.focus();
        box.select();
    },

    UpdateSiteName: function(siteID) {
        g_newname = $get('SiteManager_TextBox_' + siteID).value.replace(/^\s+|\s+$/g, '');
        if (!g_newname) return;
        SiteManager.CurrentEditSiteID = siteID;
        SiteManager._click('btnRenameSite');
    },

    CancelRenameSite: function(siteID) {
        $get('SiteManager_TextBox_' + siteID).value = $get('SiteManager_Label_' + siteID).innerHTML;
        SiteManager._setRenaming(siteID, false);
    },

    // Enter in the name box renames, Escape cancels.
    CaptureKeyStrokes: function(e) {
        var box = e.target || e.srcElement, siteID = box.id.replace('SiteManager_TextBox_', '');
        var key = e.keyCode || e.which;
        if (key == 13) {
            SiteManager.UpdateSiteName(siteID);
            e.preventDefault ? e.preventDefault() : (e.returnValue = false);
        } else if (key == 27) {
            SiteManager.CancelRenameSite(siteID);
        }
    },

    UpdateSiteDetails: function(siteID, name, physicalPath, url) {
        SiteManager._setText('SiteManager_Label_' + siteID, name);
        $get('SiteManager_TextBox_' + siteID).value = name;
        SiteManager._setText('SiteManager_Path_' + siteID, name);
        var link = $get('SiteManager_Link_' + siteID);
        link.href = url + '?resetSession=true';
        SiteManager._setText('SiteManager_Link_' + siteID, url);
        SiteManager._setText('SiteManager_DetailError_' + siteID, '');
        SiteManager._setRenaming(siteID, false);
        for (var i = 0; i < SiteManager.Sites.length; i++)
            if (SiteManager.Sites[i].ID == siteID) SiteManager.Sites[i].Name = name;
    },

    ShowCopyWebApplicationDialog: function(siteID) {
        g_siteID = siteID;
        $get('CopyWebApplicationName').value = '';
        SiteManager._display('copyProgressBar', false);
        SiteManager._showDialog('btnCopyWebApplicationDialogLaunch');
        $get('CopyWebApplicationName').focus();
    },

    CopyWebApplication: function() {
        g_newname = $get('CopyWebApplicationName').value.replace(/^\s+|\s+$/g, '');
        if (!g_newname) return;
        SiteManager._display('copyProgressBar', true);
        SiteManager._click('btnCopySite');
    },

    CopyWebApplication_OnSuccess: function(siteID, name) {
        SiteManager._display('copyProgressBar', false);
        SiteManager._hideDialog('CopyWebApplicationDialogExtender');
        SiteManager.Sites.push({ ID: siteID, Name: name });
    },

    CopyWebApplication_OnError: function(message) {
        SiteManager._display('copyProgressBar', false);
        alert(message);
    },

    // Edit: the server checks the application first; then the wizard opens it.
    EditSite: function(siteID) {
        SiteManager.CurrentEditSiteID = siteID;
        g_siteID = siteID;
        SiteManager._isApplyingSecurity = false;
        SiteManager._showProgress('lblVerifyingSite');
        SiteManager._click('btnValidateSiteBeforeEdit');
    },

    EditModifiedWebSiteOnSuccess: function() {
        SiteManager.GoToWizardPage();
    },

    // The application was changed outside: the user is asked before the wizard opens it.
    WarnUserAboutEdit: function(siteID) {
        SiteManager.CurrentEditSiteID = siteID;
        SiteManager._showDialog('btnModalWarning');
    },

    GoToWizardPage: function() {
        location.href = 'WebApplicationWizard.aspx?siteID=' + encodeURIComponent(SiteManager.CurrentEditSiteID);
    },

    EditSecurityOnSite: function(siteID) {
        SiteManager.CurrentEditSiteID = siteID;
        g_siteID = siteID;
        SiteManager._isApplyingSecurity = true;
        SiteManager._showProgress('lblVerifyingSite');
        SiteManager._click('btnValidateSiteBeforeSecuring');
    },

    // An application of an earlier version: the user may upgrade it (in its language, or another
    // template when the template row shows).
    ShowIncompatibleVersionDialog: function(siteID, language) {
        g_siteID = siteID;
        g_templateLanguage = language;
        SiteManager._display('imgUgradeMigrateProgressBar', false);
        SiteManager._showDialog('btnShowIncompatibleDialog');
    },

    UpgradeCurrentApp: function() {
        if ($get('templateLanguageRow').style.display != 'none') g_templateLanguage = $get('lstAvailableTemplates').value;
        SiteManager._display('imgUgradeMigrateProgressBar', true);
        SiteManager._click('btnUpgradeSite');
    },

    _onUpgradeClearDialog: function() {
        SiteManager._display('imgUgradeMigrateProgressBar', false);
        SiteManager._hideDialog('IncompatibleAppDialogExtender');
    },

    UpgradeOnSuccess: function() {
        SiteManager._onUpgradeClearDialog();
        SiteManager.CurrentEditSiteID = g_siteID;
        SiteManager.GoToWizardPage();
    },

    UpgradeOnError: function(message) {
        SiteManager._onUpgradeClearDialog();
        SiteManager.ShowOperationError(g_siteID, message);
    },

    // Upgrades all applications of an earlier version; once done, the same button closes the dialog.
    MigrateApps: function() {
        if (!SiteManager.HasUnMigratedSites) {
            SiteManager._hideDialog('MigrateApplicationsLaunch');
            SiteManager.GoToPage(SiteManager.CurrentPageNumber);
            return;
        }
        SiteManager._display('migrateAppsProgress', true);
        $get('btnMigrateAllApps').disabled = true;
        SiteManager._click('btnMigrateAllSites');
    },

    MigrateApps_OnReturn: function(success, resultText, report) {
        SiteManager.HasUnMigratedSites = false;
        SiteManager._display('migrateAppsProgress', false);
        $get('btnMigrateAllApps').disabled = false;
        SiteManager._setText('Label13', resultText);
        SiteManager._setText('Label14', '');
        var link = $get('lnkViewMigrateReport');
        link.style.display = '';
        link.style.cursor = 'pointer';
        link.onclick = function() {
            var view = window.open('', 'MigrationReport');
            view.document.body.innerHTML = '';
            view.document.body.appendChild(view.document.createElement('pre')).appendChild(view.document.createTextNode(report.split(':::').join('\n')));
        };
    },

    // The context menu of a row, at the mouse; its links act on that row's application.
    ShowContextMenu: function(e) {
        for (var element = e.target || e.srcElement; element && element.id !== undefined; element = element.parentNode) {
            // the row ids end in the repeater item index: ..._SiteRow_<site id>_<index>
            var match = /SiteRow_(.+?)(_\d+)?$/.exec(element.id || "");
            if (match) { SiteManager._contextSiteID = match[1]; break; }
        }
        var menu = $get('ApplicationsContextMenu');
        menu.style.position = 'absolute';
        menu.style.left = (e.pageX || e.clientX) + 'px';
        menu.style.top = (e.pageY || e.clientY) + 'px';
        menu.style.display = '';
    },

    HideContextMenu: function() {
        SiteManager._display('ApplicationsContextMenu', false);
    },

    CopySelectedApplication: function() {
        SiteManager.HideContextMenu();
        SiteManager.ShowCopyWebApplicationDialog(SiteManager._contextSiteID);
    },

    DeleteSelectedApplication: function() {
        SiteManager.HideContextMenu();
        SiteManager.DeleteSite(SiteManager._contextSiteID);
    },

    RenameSelectedApplication: function() {
        SiteManager.HideContextMenu();
        SiteManager._expandDetail(SiteManager._contextSiteID);
        SiteManager.RenameSite(SiteManager._contextSiteID);
    },

    RestartSelectedApplication: function() {
        SiteManager.HideContextMenu();
        SiteManager.RestartSite(SiteManager._contextSiteID);
    },

    EditSelectedApplication: function() {
        SiteManager.HideContextMenu();
        SiteManager.EditSite(SiteManager._contextSiteID);
    },

    EditPermissionsForSelectedApplication: function() {
        SiteManager.HideContextMenu();
        SiteManager.EditSecurityOnSite(SiteManager._contextSiteID);
    }
};
