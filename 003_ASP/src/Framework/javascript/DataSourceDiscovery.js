// DataSourceDiscovery user control (DataSourceDiscovery.ascx): its dialog with the services browser, which
// the wizard steps open to add a map service or a task's service. The control sets ModalExtenderID (the
// dialog's modal popup) and ServicesBrowserID. Steps that add or remove servers tell the wizard, and the
// browser of another step reads the servers again when that step loads.
var ModalExtenderID = '';
var ServicesBrowserID = '';

function showDataSourceDiscoveryModalDialog() {
    if (top.ManagerApplication) top.ManagerApplication.IsDisplayingModalPopup = true;
    $get(ServicesBrowserID).style.display = '';
    var browser = $find(ServicesBrowserID);
    if (browser && !browser._discoveryHooked) {
        browser._discoveryHooked = true;
        browser.add_resourcePickCancelled(hideDataSourceDiscoveryModalDialog);
        // a service picked with a double click closes the dialog (the server closes it when
        // AutoCloseBrowserOnDoubleClick is off)
        browser.add_resourcePicked(function(sender, args) { if (args.doubleClick) hideDataSourceDiscoveryModalDialog(); });
    }
    $find(ModalExtenderID).show();
}

function hideDataSourceDiscoveryModalDialog() {
    $find(ModalExtenderID).hide();
    if (top.ManagerApplication) top.ManagerApplication.StopModalPopUp();
}

// A server was added or removed on this step: only this step's browser knows the servers as they are.
function NotifyWizardOfDataSourceChange() {
    var wizard = parent.ApplicationBuilderWizard;
    if (wizard) wizard._stepsWithCurrentDataSources = [location.pathname];
}

// The page's onload: servers changed on another step are read again.
function CheckForDataSourcesChanged(doc) {
    var wizard = parent.ApplicationBuilderWizard, browser = $find(ServicesBrowserID);
    var current = wizard ? wizard._stepsWithCurrentDataSources : null;
    if (current && Array.indexOf(current, location.pathname) < 0 && browser) {
        current.push(location.pathname);
        browser.reset();
    }
}

// A message in the browser's status line (a service that could not be added) or its message line.
function _setBrowserMessage(name, text) {
    var browser = $find(ServicesBrowserID), label = browser ? browser._get(name) : null;
    if (!label) return;
    label.innerHTML = '';
    label.appendChild(document.createTextNode(text));
}

function showServiceAddFailedMessage(message) {
    _setBrowserMessage('lblMessage', '');
    _setBrowserMessage('statusLabel', message);
}
