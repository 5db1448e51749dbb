// Client side of ScaleBarConfigurator (ScaleBarConfigurator.cs): style, units, label texts, significant digits
// and the bar and text colours (its references barColor and foreColor, the colour pickers) of the scale bar;
// each change goes to the server (scaleBarStyleChanged, scaleBarUnitConversionGroupChanged, labelTextChanged,
// significantDigitsChanged, barColorChanged, foreColorChanged).
Type.registerNamespace('ESRI.ADF.UI');

ESRI.ADF.UI.ScaleBarConfigurator = function(element) {
    ESRI.ADF.UI.ScaleBarConfigurator.initializeBase(this, [element]);
};

// the values of ScaleBarStyle and ScaleBarUnitConversionGroup, in their order
ESRI.ADF.UI.ScaleBarConfigurator.Styles = ['Alternating', 'DoubleAlternating', 'SingleDivisions', 'Scaleline'];
ESRI.ADF.UI.ScaleBarConfigurator.UnitGroups = ['MilesFeet', 'KilometerMeter'];

ESRI.ADF.UI.ScaleBarConfigurator.prototype = {
    initialize: function() {
        ESRI.ADF.UI.ScaleBarConfigurator.callBaseMethod(this, 'initialize');
        var scaleBar = this._scaleBarInstance || this._defaultScaleBarRepresentation, type = ESRI.ADF.UI.ScaleBarConfigurator;
        var styles = $get(this._stylesListID), groups = $get(this._unitConversionGroupsListID);
        this._fill(styles, type.Styles, scaleBar.ScaleBarStyle);
        this._fill(groups, [this._resMiles + ' / ' + this._resFeet, this._resKm + ' / ' + this._resM], scaleBar.ScaleBarUnitConversionGroup);
        // the label text holds the large and the small unit's text, separated by ';'
        var texts = (scaleBar.LabelText || '').split(';');
        this._setUnitTexts(scaleBar.ScaleBarUnitConversionGroup, texts[0], texts[1]);
        $get(this._significantDigitsID).value = scaleBar.SignificantDigits;
        this._barColor.set_color(scaleBar.BarColor);
        this._foreColor.set_color(scaleBar.ForeColor);

        this._onChange(styles, function() { return 'scaleBarStyleChanged&scaleBarStyle=' + type.Styles[styles.selectedIndex]; });
        this._onChange(groups, function() {
            this._setUnitTexts(groups.selectedIndex);
            return 'scaleBarUnitConversionGroupChanged&scaleBarUnitConversionGroup=' + type.UnitGroups[groups.selectedIndex];
        });
        this._onChange($get(this._labelTextLargeUnitID), function() { return this._labelTextArgument(); });
        this._onChange($get(this._labelTextSmallUnitID), function() { return this._labelTextArgument(); });
        this._onChange($get(this._significantDigitsID), function() { return 'significantDigitsChanged&significantDigits=' + $get(this._significantDigitsID).value; });
        this._barColor.add_colorChanged(Function.createDelegate(this, function(sender) { this._callback('EventArg=barColorChanged&barColor=' + encodeURIComponent(sender.get_color())); }));
        this._foreColor.add_colorChanged(Function.createDelegate(this, function(sender) { this._callback('EventArg=foreColorChanged&foreColor=' + encodeURIComponent(sender.get_color())); }));
    },

    _fill: function(list, texts, selected) {
        list.options.length = 0;
        for (var i = 0; i < texts.length; i++) list.options.add(new Option(texts[i], String(i)));
        list.selectedIndex = selected;
    },

    _setUnitTexts: function(group, large, small) {
        $get(this._labelTextLargeUnitID).value = large || (group == 1 ? this._resKm : this._resMiles);
        $get(this._labelTextSmallUnitID).value = small || (group == 1 ? this._resM : this._resFeet);
    },

    _labelTextArgument: function() {
        var text = $get(this._labelTextLargeUnitID).value + ';' + $get(this._labelTextSmallUnitID).value;
        return 'labelTextChanged&labelText=' + text.replace(/&/g, '__amp__');
    },

    _onChange: function(control, argument) {
        $addHandler(control, 'change', Function.createDelegate(this, function() { this._callback('EventArg=' + argument.call(this)); }));
    },

    _callback: function(argument) {
        new Function('argument', 'var context=null;' + this._callbackFunctionString)(argument);
    }
};

(function(names) {
    for (var i = 0; i < names.length; i++) (function(name) {
        ESRI.ADF.UI.ScaleBarConfigurator.prototype['get_' + name] = function() { return this['_' + name]; };
        ESRI.ADF.UI.ScaleBarConfigurator.prototype['set_' + name] = function(value) { this['_' + name] = value; };
    })(names[i]);
})(['callbackFunctionString', 'stylesListID', 'unitConversionGroupsListID', 'labelTextLargeUnitID', 'labelTextSmallUnitID',
    'significantDigitsID', 'resMiles', 'resFeet', 'resKm', 'resM', 'scaleBarInstance', 'defaultScaleBarRepresentation',
    'barColor', 'foreColor']);

ESRI.ADF.UI.ScaleBarConfigurator.registerClass('ESRI.ADF.UI.ScaleBarConfigurator', Sys.UI.Control);

if (typeof(Sys) !== 'undefined') Sys.Application.notifyScriptLoaded();
