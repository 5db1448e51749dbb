// The wizard's last step (SummaryStep.aspx): what Finish will publish, read from the wizard's web site.
function LoadSummaryMessage(doc) {
    var site = parent.ApplicationBuilderWizard.WebSite, defaultPort = site.HttpScheme == 'https://' ? 443 : 80;
    var port = site.Port == defaultPort ? '' : ':' + site.Port;
    var show = function(id, text) {
        var element = doc.getElementById(id);
        element.innerHTML = '';
        element.appendChild(doc.createTextNode(text || ''));
    };
    show('SummaryHost', site.Host);
    show('SummarySiteName', site.Name);
    show('SummaryUrl', site.HttpScheme + (site.InternetHost || site.Host) + port + '/' + site.Path);
    show('SummaryPhysicalPath', site.PhysicalPath);
    doc.getElementById('chkViewSite').checked = parent.ApplicationBuilderWizard.LaunchApplicationInNewWindow;
}

// "View the application when done": Finish opens it in a new window.
function ToggleLaunchApplicationInNewWindow(checkBox) {
    parent.ApplicationBuilderWizard.LaunchApplicationInNewWindow = checkBox.checked;
}
