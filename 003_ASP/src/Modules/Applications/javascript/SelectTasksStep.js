// The wizard's Tasks step (SelectTasksStep.aspx): tasks picked from the available ones, arranged in folders,
// renamed in place, configured (the configurator shows after the postback of btnConfigure2), their
// supporting services and geocoding settings; Next checks the tasks' configurations (TaskValidator). The
// callback buttons read the globals below.
var g_selectedNodeName = '';
var g_tasksNodeCnt = 0;
var g_folderNodeIds = [];
var g_EditCellValue = '';
var g_minCandidateScore = '';
var g_minMatchScore = '';

function _showPopup(launchButtonId) {
    if (top.ManagerApplication) top.ManagerApplication.IsDisplayingModalPopup = true;
    $get(launchButtonId).click();
}

function _hidePopup(extenderId) {
    var popup = $find(extenderId);
    if (popup) popup.hide();
    if (top.ManagerApplication) top.ManagerApplication.StopModalPopUp();
}

function showHideNoTasksSelectedMessage(hasTasks, selectedNodeIsTask) {
    $get('NoTasksSelectedMsg').style.display = hasTasks ? 'none' : '';
    $get('SelectedTasks').style.display = hasTasks ? '' : 'none';
    $get('btnConfigure').disabled = !(hasTasks && selectedNodeIsTask);
}

// The arrange buttons that apply to the selected node.
function EnableDisableReArrangeSelectedTaskButtons(up, down, left, right, deleteFolder) {
    var buttons = { btnUp: up, btnDown: down, btnLeft: left, btnRight: right, btnRemoveFolder: deleteFolder };
    for (var id in buttons) {
        var button = $get(id);
        if (!button) continue;
        button.disabled = !buttons[id];
        button.style.opacity = buttons[id] ? 1 : 0.4;
        button.style.pointerEvents = buttons[id] ? '' : 'none';
    }
}

// Available tasks dialog: a task clicked in its tree may be added; OK (or a double click) adds it.
function ShowAvailableTasksPanel() {
    $get('btnAvailableTasksOk').disabled = true;
    _showPopup('btnLaunchAvailableTasksPanel');
}

function AvailableTasks_OnClick() {
    $get('btnAvailableTasksOk').disabled = false;
}

function AvailableTasks_OnPicked() {
    _hidePopup('LaunchAvailableTasksModalPopupExtender');
    $get('btnAddTask').click();
}

function DeleteSelectedTask() {
    if (g_selectedNodeName) _showPopup('btnLaunchConfirmDelete');
    return false;
}

function doRemoveTask() {
    if (top.ManagerApplication) top.ManagerApplication.StopModalPopUp();
    $get('btnDeleteTask').click();
}

function ShowRemoveFolder() {
    _showPopup('btnLaunchConfirmDeleteFolder');
}

function doRemoveFolder() {
    if (top.ManagerApplication) top.ManagerApplication.StopModalPopUp();
    $get('btnReArrangeSelectedTasks').click();
}

function folderNodeAdded(nodeId) {
    g_folderNodeIds.push(nodeId);
}

function folderNodeRemoved(nodeId) {
    Array.remove(g_folderNodeIds, nodeId);
}

// Renames a node in place: its text becomes a box; Enter or leaving the box sends the new text.
function StartEdit(cell, finishButtonId) {
    if (cell.getElementsByTagName('input').length) return;
    var text = cell.textContent, box = document.createElement('input');
    box.type = 'text';
    box.value = text;
    cell.innerHTML = '';
    cell.appendChild(box);
    box.focus();
    var done = false, finish = function(save) {
        if (done) return;
        done = true;
        cell.innerHTML = '';
        cell.appendChild(document.createTextNode(save && box.value ? box.value : text));
        if (save && box.value && box.value != text) {
            g_EditCellValue = box.value.replace(/&/g, '__amp__');
            $get(finishButtonId).click();
        }
    };
    box.onkeydown = function(e) {
        if (e.keyCode == 13) { finish(true); return false; }
        if (e.keyCode == 27) finish(false);
    };
    box.onblur = function() { finish(true); };
}

// Configure: the server loads the task's configurator in a postback of btnConfigure2 and says in visibleDialog
// what to show when the page comes back (pageLoad): the configurator, the services dialog (a service is
// missing) or a message.
function doConfigureTask() {
    $get('imgProgressBarConfigure').style.display = '';
    $get('lblConfigureMsg').innerHTML = '';
    $get('btnConfigure2').click();
}

function pageLoad() {
    var field = $get('visibleDialog'), dialog = field.value, message = $get('configuratorMessage').value;
    field.value = 'none';
    $get('imgProgressBarConfigure').style.display = 'none';
    $get('cmdAddService').onclick = function() { showDataSourceDiscoveryModalDialog(); return false; };
    if (dialog == 'taskConfigurator') _showPopup('btnLaunchTaskPanelPopup');
    else if (dialog == 'servicesDialog') { showDataSourceDiscoveryModalDialog(); showServiceAddFailedMessage(message); }
    else if (dialog == 'fail') $get('lblConfigureMsg').appendChild(document.createTextNode(message));
}

function HideTaskConfigurator() {
    _hidePopup('TaskPanelPopupExtender');
}

// The service the task needs was picked: the configurator opens when it could be set up (the server sends
// the service's FailedToInitialize and its failure). One added with Add of the open Supporting services
// dialog is listed there.
function OnServicePicked(failed, message) {
    hideDataSourceDiscoveryModalDialog();
    NotifyWizardOfDataSourceChange();
    if (failed != 'true' && $get('SelectedTasksPanel').style.display == 'none') doConfigureTask();
    else if (message) $get('lblConfigureMsg').appendChild(document.createTextNode(message));
}

function OnServicePickCancelled() {
    hideDataSourceDiscoveryModalDialog();
}

// Supporting services dialog: the services the tasks use, and the geocoding settings of one.
function ShowSupportingServicesPanel() {
    HideGeocodeServiceDetails();
    _showPopup('btnShowSelectedServices');
}

function HideSupportingServicesPanel() {
    if (top.ManagerApplication) top.ManagerApplication.StopModalPopUp();
}

function DeleteSelectedSupportingService() {
    $get('btnRemoveSelectedService').click();
}

function ShowGeocodeServiceDetails(useDefault, minCandidateScore, minMatchScore, showAllCandidates) {
    $get('ServiceSettingsPanel').style.display = '';
    $get('rbGeocodeDefaultSettings').checked = useDefault;
    $get('rbGeocodeCustomSettings').checked = !useDefault;
    $get('txtMinCandidateScore').value = minCandidateScore;
    $get('txtMinMatchScore').value = minMatchScore;
    $get('ddlShowAll').selectedIndex = showAllCandidates ? 1 : 0; // items: False, True
    _enableGeocodeSettings(!useDefault);
}

function HideGeocodeServiceDetails() {
    var panel = $get('ServiceSettingsPanel');
    if (panel) panel.style.display = 'none';
}

function _enableGeocodeSettings(enabled) {
    $get('txtMinCandidateScore').disabled = $get('txtMinMatchScore').disabled = $get('ddlShowAll').disabled = !enabled;
}

// The default settings put the service's own values back.
function DisableDefaultGeocodeSettings(useDefault) {
    _enableGeocodeSettings(!useDefault);
    if (useDefault) $get('btnResetGeocodeServiceSettings').click();
}

function SetGeocodeSericeMinCandidateScore(box) {
    g_minCandidateScore = box.value;
    $get('btnSetGeocodeServiceMinCandidateScore').click();
}

function SetGeocodeSericeMinMatchScore(box) {
    g_minMatchScore = box.value;
    $get('btnSetGeocodeServiceMinMatchScore').click();
}

function SetGeocodeSericeShowAllCandidates(list) {
    $get('btnSetGeocodeServiceShowAllScore').click();
}

// Next: the server checks every task's configuration.
var TaskValidator = {
    ValidateTaskConfigurations: function() {
        $get('btnValidateTaskConfigurations').click();
    },

    OnValidationSuccess: function() {
        parent.ApplicationBuilderWizard.NextWizardStep('SelectTasksStep');
    },

    OnValidationFailure: function(doc, message) {
        doc.getElementById('Label5').innerHTML = message;
        _showPopup('btnLaunchInvalidTaskConfigurationsPanel');
    }
};
