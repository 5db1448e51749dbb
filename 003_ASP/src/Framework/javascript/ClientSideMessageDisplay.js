// The error dialog of ClientSideMessageDisplay (the control's panel and its modal popup extender): errors
// of the server (ErrorPage, failed partial postbacks) and of the browser, with their details on demand.
var ClientSideMessageDisplay = {
    EnableDetailedMessages: false,
    ServerSideMessage: '',
    ClientSideMessage: '',
    ShowDetailsText: '',
    HideDetailsText: '',
    DebugWindowUrl: '',

    _show: function(message, details) {
        $get('lblMessageText').innerHTML = '';
        $get('lblMessageText').appendChild(document.createTextNode(message));
        var panel = $get('MessageDetailsPanel');
        panel.innerHTML = '';
        panel.appendChild(document.createElement('pre')).appendChild(document.createTextNode(details || ''));
        panel.style.display = 'none';
        $get('ToggleDetailsText').innerHTML = this.ShowDetailsText;
        $get('ShowDetailedMessageRow').style.display = (this.EnableDetailedMessages && details) ? '' : 'none';
        $get('DetailedMessageRow').style.display = (this.EnableDetailedMessages && details) ? '' : 'none';
        var popup = $find('ClientSideMessageDisplayPanelExtender');
        if (popup) popup.show();
        else alert(message);
    },

    // An error of the server: its message and the exception (Utility.GetExceptionAsJSON) as details.
    OnServer_ApplicationError: function(message, exception) {
        var details = [];
        for (var e = exception; e; e = e.InnerException)
            details.push(e.ExceptionType + ': ' + e.Message + '\n' + (e.StackTrace || ''));
        ClientSideMessageDisplay._show(ClientSideMessageDisplay.ServerSideMessage + ' ' + message, details.join('\n'));
    },

    ToggleMessageDetails: function() {
        var panel = $get('MessageDetailsPanel'), hidden = panel.style.display == 'none';
        panel.style.display = hidden ? '' : 'none';
        $get('ToggleDetailsText').innerHTML = hidden ? this.HideDetailsText : this.ShowDetailsText;
    },

    OnOk: function() {
        $get('MessageDetailsPanel').style.display = 'none';
    },

    OnCancel: function() {
        $get('MessageDetailsPanel').style.display = 'none';
    },

    // Takes away the message dialog when it shows.
    _SuppressErrorMsg: function() {
        var popup = $find('ClientSideMessageDisplayPanelExtender');
        if (popup && $get('ClientSideMessageDisplayPanel').style.display != 'none') popup.hide();
    },

    // Sys.Debug's trace output: with detailed messages on, each line goes to the debug console window.
    TraceMessage: function(text) {
        if (ClientSideMessageDisplay.EnableDetailedMessages)
            window.open(ClientSideMessageDisplay.DebugWindowUrl.replace(/^\/\//, '/') + '?msg=' + encodeURIComponent(text), 'DebugConsole');
    }
};

// An error in the browser's scripts.
window.onerror = function(message, source, line) {
    if (window.$find && document.getElementById('ClientSideMessageDisplayPanel'))
        ClientSideMessageDisplay._show(ClientSideMessageDisplay.ClientSideMessage || message, message + '\n' + source + ':' + line);
};

// Keeps the details of the message dialog within the window.
function resetSize() {
    var panel = $get('MessageDetailsPanel');
    if (panel) panel.style.maxHeight = Math.max(100, document.documentElement.clientHeight / 3) + 'px';
}
