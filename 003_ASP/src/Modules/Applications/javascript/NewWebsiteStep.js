// The wizard's first step (NewWebSiteStep.aspx): name, description, host, port and template of the new web
// application. Next sends them to the server (btnIsValidWebApplication, whose arguments read the globals
// below); ValidationOnReturn gets its answer. In edit mode Next goes on to the next step.
var g_hostName = '';
var g_portNum = '';
var g_virtualDir = '';
var g_templateLanguage = '';
// the template has been loaded into the wizard already (the user came back to this step)
var g_templateLoaded = !!parent.ApplicationBuilderWizard.TemplateDirectoryPath;
var g_ShowAdvancedOptionsText = '';
var g_HideAdvancedOptionsText = '';
var g_DefaultHttpPort = '80';
var g_DefaultHttpsPort = '443';

function _stepMessage() {
    return $get('newWebsiteMsg');
}

// Puts back the step's prompt in place of an error.
function ClearErrors(doc) {
    var message = doc.getElementById('newWebsiteMsg');
    if (message._prompt === undefined) message._prompt = message.innerHTML;
    message.innerHTML = message._prompt;
    message.className = '';
}

function _showError(text) {
    var message = _stepMessage();
    message.innerHTML = '';
    message.appendChild(document.createTextNode(text));
    message.className = 'error-msg';
}

// Shows or hides the row of host, port, address and template.
function toggleAdvancedOptions() {
    var row = $get('txtHostName').parentNode.parentNode, shown = row.style.display == 'none';
    row.style.display = shown ? '' : 'none';
    $get('toggleOptionsLink').innerHTML = shown ? g_HideAdvancedOptionsText : g_ShowAdvancedOptionsText;
}

// Another host than the one the browser talks to gets a warning.
function hostName_OnChange(box) {
    var host = box.value.replace(/^\s+|\s+$/g, '').toLowerCase();
    if (host && host != location.hostname.toLowerCase() && host != 'localhost' && host != g_hostName.toLowerCase()) {
        if (top.ManagerApplication) top.ManagerApplication.IsDisplayingModalPopup = true;
        $get('btnLaunchHostNameWarningDialog').click();
    }
    g_hostName = host;
}

// The port follows the scheme while it is the other scheme's default.
function HttpScheme_OnChange(list) {
    var port = $get('txtPortNum');
    if (list.value == 'https://' && port.value == g_DefaultHttpPort) port.value = g_DefaultHttpsPort;
    else if (list.value == 'http://' && port.value == g_DefaultHttpsPort) port.value = g_DefaultHttpPort;
    parent.ApplicationBuilderWizard.WebSite.HttpScheme = list.value;
}

function InternetHost_OnChange(box) {
    parent.ApplicationBuilderWizard.WebSite.InternetHost = box.value;
}

// Another template has to be loaded again.
function OnTemplateChange() {
    g_templateLoaded = false;
}

function SaveChangesToDescription(box) {
    parent.ApplicationBuilderWizard.WebSite.Description = box.value;
}

function ValidateWebApplication() {
    ClearErrors(document);
    // editing: the application keeps its name, host and port, so there is no new one to check
    if (parent.ApplicationBuilderWizard.IsEditMode) {
        parent.ApplicationBuilderWizard.NextWizardStep('NewWebSiteStep');
        return;
    }
    g_hostName = $get('txtHostName').value.replace(/^\s+|\s+$/g, '');
    g_portNum = $get('txtPortNum').value.replace(/^\s+|\s+$/g, '');
    g_virtualDir = $get('txtSiteName').value.replace(/^\s+|\s+$/g, '');
    g_templateLanguage = $get('lstAvailableTemplates').value;
    $get('btnIsValidWebApplication').click();
}

// "success::physical path::template folder", or "kind of error::message".
function ValidationOnReturn(result) {
    var parts = result.split('::');
    if (parts[0] != 'success') {
        _showError(parts.slice(1).join('::'));
        return;
    }
    var wizard = parent.ApplicationBuilderWizard, site = wizard.WebSite;
    site.Host = g_hostName;
    site.Port = parseInt(g_portNum, 10);
    site.Name = site.Path = g_virtualDir;
    site.HttpScheme = $get('httpScheme').value;
    site.InternetHost = $get('txtInternetHostName').value || g_hostName;
    site.Description = $get('txtDescription').value;
    site.PhysicalPath = parts[1];
    wizard.TemplateDirectoryPath = parts[2];
    g_templateLoaded = true;
    wizard.NextWizardStep('NewWebSiteStep');
}
