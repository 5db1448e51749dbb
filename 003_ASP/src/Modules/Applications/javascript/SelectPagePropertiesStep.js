// The wizard's Page Properties step (SelectPagePropertiesStep.aspx): title, theme and links of the web
// application's page, each change sent to the page's web methods (PageMethods).
function SetPageTitle(box) {
    PageMethods.SetWebApplicationPageTitle(box.value, String(Math.random()));
}

// A theme's banner picked in the theme dialog.
function SetWebSiteTheme(themeName, image) {
    PageMethods.SetWebApplicationTheme(themeName, String(Math.random()), function() {
        SetThemeBackgroundImage(image.src);
    });
    $find('LaunchThemeSelectorModalPopupExtender').hide();
    if (top.ManagerApplication) top.ManagerApplication.StopModalPopUp();
}

// Shows the chosen theme's banner; a click on it opens the theme dialog.
function SetThemeBackgroundImage(url) {
    var cell = $get('themeBannerRowCell');
    if (!cell) return;
    cell.style.backgroundImage = "url('" + url + "')";
    cell.style.cursor = 'pointer';
    cell.onclick = function() {
        if (top.ManagerApplication) top.ManagerApplication.IsDisplayingModalPopup = true;
        $get('btnShowThemeSelector').click();
    };
}

// The links grid's changes go to the server by index.
function attachEventsForMenuLinksGrid() {
    var components = Sys.Application.getComponents();
    for (var i = 0; i < components.length; i++) {
        var grid = components[i];
        if (!ESRI.ADF.UI.MenuLinksGrid.isInstanceOfType(grid)) continue;
        grid.add_linkSaved(function(sender, args) { PageMethods.UpdateWebSiteLink(args.index, args.text, args.url, String(Math.random())); });
        grid.add_linkDeleted(function(sender, args) { PageMethods.DeleteWebSiteLinkRow(args.index, String(Math.random())); });
        grid.add_linkMovedUp(function(sender, args) { PageMethods.MoveWebSiteLinkUp(args.index, String(Math.random())); });
        grid.add_linkMovedDown(function(sender, args) { PageMethods.MoveWebSiteLinkDown(args.index, String(Math.random())); });
    }
}
