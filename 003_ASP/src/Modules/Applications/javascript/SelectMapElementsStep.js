// The wizard's Map Elements step (SelectMapElementsStep.aspx): the map elements of the page
// (MapPageElementsPanelController.MapPageElements: ID, DisplayName, Description, IsAddedToPage,
// CanVisibilityBeToggled), each with a check box that adds it to the page (the page's web method
// ToggleMapElementVisibility) and a link that shows its configurator ("<ID>Configurator") in the panel.
var MapPageElementsPanelController = {
    BaseURL: '',
    MapPageElements: [],
    _selected: null,

    _show: function(elementId) {
        var elements = MapPageElementsPanelController.MapPageElements;
        for (var i = 0; i < elements.length; i++) {
            var configurator = $get(elements[i].ID + 'Configurator');
            if (configurator) configurator.style.display = elements[i].ID == elementId ? '' : 'none';
        }
        MapPageElementsPanelController._selected = elementId;
    }
};

// The page's onload: the list of elements above the configurators, the first one shown.
function StartMapPageElementsPanelController(doc) {
    var panel = doc.getElementById('pageElementsConfigurator'), list = doc.createElement('table');
    panel.insertBefore(list, panel.firstChild);
    var elements = MapPageElementsPanelController.MapPageElements;
    for (var i = 0; i < elements.length; i++) {
        var element = elements[i], row = list.insertRow(-1), cell = row.insertCell(-1);
        var box = cell.appendChild(doc.createElement('input'));
        box.type = 'checkbox';
        box.id = 'MapPageElement_' + element.ID;
        box.checked = element.IsAddedToPage;
        box.disabled = !element.CanVisibilityBeToggled;
        box.onclick = (function(element, box) {
            return function() {
                element.IsAddedToPage = box.checked;
                PageMethods.ToggleMapElementVisibility(element.ID, box.checked, String(Math.random()));
            };
        })(element, box);
        var link = cell.appendChild(doc.createElement('a'));
        link.appendChild(doc.createTextNode(element.DisplayName));
        link.title = element.Description;
        link.style.cursor = 'pointer';
        link.onclick = (function(id) { return function() { MapPageElementsPanelController._show(id); }; })(element.ID);
    }
    if (elements.length) MapPageElementsPanelController._show(elements[0].ID);
}
