// The wizard's Local Servers step (LocalServersStep.aspx): the account the web application runs the local
// GIS server connections as, and whether it keeps layer information in application state. The changes go
// to the page's web methods (PageMethods).
var _savedUserName = '';

// The account can be changed only when the application has local server connections; with loadIdentity
// the account's name is fetched.
function CheckForLocalServerConnections(doc, loadIdentity) {
    PageMethods.HasLocalArcGISConnections(String(Math.random()), function(hasConnections) {
        doc.getElementById('lnkChange').style.display = hasConnections ? '' : 'none';
    });
    if (loadIdentity)
        PageMethods.GetWebApplicationUserIdentityUserName(String(Math.random()), function(userName) {
            doc.getElementById('txtUserName').value = userName;
        });
    doc.getElementById('rowPassword').style.display = 'none';
}

function _setIdentityEditing(editing) {
    $get('txtUserName').disabled = !editing;
    $get('rowPassword').style.display = editing ? '' : 'none';
    $get('lnkChange').style.display = editing ? 'none' : '';
    $get('txtPassword').value = '';
}

function EnableUserIdentityEditing() {
    _savedUserName = $get('txtUserName').value;
    _setIdentityEditing(true);
    $get('txtUserName').focus();
}

function CancelIdentityChange() {
    $get('txtUserName').value = _savedUserName;
    _setIdentityEditing(false);
}

function SaveNewApplicationIdentity() {
    PageMethods.ChangeApplicationIdentity($get('txtUserName').value, $get('txtPassword').value, String(Math.random()), function() {
        _setIdentityEditing(false);
    });
}

function saveCacheTimeOutValue() {
    PageMethods.EnableCacheTimeOut($get('chkCacheLayerInfoInAppState').checked);
}
