// Client side of MenuLinksGrid (MenuLinksGrid.cs): the web page's links as rows of name and URL in its grid
// div; a row is edited in place (Edit, then Save or Cancel), deleted, or moved up and down when selected;
// the add link appends a new row. Each change raises an event (linkSaved, linkDeleted, linkMovedUp,
// linkMovedDown) with the row's index, which the page sends to the server.
Type.registerNamespace('ESRI.ADF.UI');

ESRI.ADF.UI.MenuLinksGrid = function(element) {
    ESRI.ADF.UI.MenuLinksGrid.initializeBase(this, [element]);
    this._menuItems = [];
    this._ids = {};
    this._selected = -1;
};

ESRI.ADF.UI.MenuLinksGrid.prototype = {
    get_MenuItems: function() { return this._menuItems; },
    set_MenuItems: function(value) { this._menuItems = value || []; },
    get_ids: function() { return this._ids; },
    set_ids: function(value) { this._ids = value; },
    get_newLinkText: function() { return this._newLinkText; },
    set_newLinkText: function(value) { this._newLinkText = value; },
    get_newUrlText: function() { return this._newUrlText; },
    set_newUrlText: function(value) { this._newUrlText = value; },
    get_editTooltip: function() { return this._editTooltip; },
    set_editTooltip: function(value) { this._editTooltip = value; },
    get_deleteTooltip: function() { return this._deleteTooltip; },
    set_deleteTooltip: function(value) { this._deleteTooltip = value; },
    get_saveTooltip: function() { return this._saveTooltip; },
    set_saveTooltip: function(value) { this._saveTooltip = value; },
    get_cancelTooltip: function() { return this._cancelTooltip; },
    set_cancelTooltip: function(value) { this._cancelTooltip = value; },

    add_linkSaved: function(handler) { this.get_events().addHandler('linkSaved', handler); },
    add_linkDeleted: function(handler) { this.get_events().addHandler('linkDeleted', handler); },
    add_linkMovedUp: function(handler) { this.get_events().addHandler('linkMovedUp', handler); },
    add_linkMovedDown: function(handler) { this.get_events().addHandler('linkMovedDown', handler); },
    _raise: function(name, args) {
        var handler = this.get_events().getHandler(name);
        if (handler) handler(this, args);
    },

    initialize: function() {
        ESRI.ADF.UI.MenuLinksGrid.callBaseMethod(this, 'initialize');
        $addHandler($get(this._ids.addNewLink), 'click', Function.createDelegate(this, this._addNew));
        $addHandler($get(this._ids.upImage), 'click', Function.createDelegate(this, function() { this._move(-1); }));
        $addHandler($get(this._ids.downImage), 'click', Function.createDelegate(this, function() { this._move(1); }));
        $get(this._ids.addNewLink).style.cursor = 'pointer';
        this._render(-1);
    },

    // Draws the rows; the row editing shows text boxes.
    _render: function(editing) {
        var grid = $get(this._ids.gridDiv);
        grid.innerHTML = '';
        var table = grid.appendChild(document.createElement('table'));
        table.style.width = '100%';
        for (var i = 0; i < this._menuItems.length; i++) {
            var item = this._menuItems[i], row = table.insertRow(-1);
            row.className = i == this._selected ? 'selectedItem' : '';
            $addHandler(row, 'click', this._selectHandler(i));
            if (i == editing) {
                this._textBox(row.insertCell(-1), item.Text, 'name');
                this._textBox(row.insertCell(-1), item.NavigateUrl, 'url');
                var actions = row.insertCell(-1);
                this._action(actions, this._saveTooltip, function(index, row) {
                    var boxes = row.getElementsByTagName('input');
                    this._menuItems[index] = { Text: boxes[0].value, NavigateUrl: boxes[1].value };
                    this._raise('linkSaved', { index: index, text: boxes[0].value, url: boxes[1].value });
                    this._render(-1);
                }, i, row);
                this._action(actions, this._cancelTooltip, function(index) {
                    if (this._menuItems[index].isNew) this._menuItems.splice(index, 1);
                    this._render(-1);
                }, i, row);
            } else {
                row.insertCell(-1).appendChild(document.createTextNode(item.Text));
                row.insertCell(-1).appendChild(document.createTextNode(item.NavigateUrl));
                var cell = row.insertCell(-1);
                this._action(cell, this._editTooltip, function(index) { this._render(index); }, i, row);
                this._action(cell, this._deleteTooltip, function(index) {
                    this._menuItems.splice(index, 1);
                    this._selected = -1;
                    this._raise('linkDeleted', { index: index });
                    this._render(-1);
                }, i, row);
            }
        }
    },

    _textBox: function(cell, value, name) {
        var box = cell.appendChild(document.createElement('input'));
        box.type = 'text';
        box.name = name;
        box.value = value;
    },

    _action: function(cell, text, action, index, row) {
        var link = cell.appendChild(document.createElement('a'));
        link.appendChild(document.createTextNode(text));
        link.style.cursor = 'pointer';
        link.style.marginRight = '4px';
        $addHandler(link, 'click', Function.createDelegate(this, function(e) { e.stopPropagation(); action.call(this, index, row); }));
    },

    _selectHandler: function(index) {
        return Function.createDelegate(this, function() {
            this._selected = index;
            var rows = $get(this._ids.gridDiv).getElementsByTagName('tr');
            for (var i = 0; i < rows.length; i++) rows[i].className = i == index ? 'selectedItem' : '';
        });
    },

    _addNew: function() {
        // the server adds a link saved under an index past the end
        this._menuItems.push({ Text: this._newLinkText, NavigateUrl: this._newUrlText, isNew: true });
        this._render(this._menuItems.length - 1);
    },

    _move: function(step) {
        var index = this._selected, other = index + step;
        if (index < 0 || other < 0 || other >= this._menuItems.length) return;
        var item = this._menuItems[index];
        this._menuItems[index] = this._menuItems[other];
        this._menuItems[other] = item;
        this._selected = other;
        this._raise(step < 0 ? 'linkMovedUp' : 'linkMovedDown', { index: index });
        this._render(-1);
    }
};

ESRI.ADF.UI.MenuLinksGrid.registerClass('ESRI.ADF.UI.MenuLinksGrid', Sys.UI.Control);

if (typeof(Sys) !== 'undefined') Sys.Application.notifyScriptLoaded();
