// Client side of ToolbarConfigurator (ToolbarConfigurator.cs): its panel has only a description; the
// step shows and hides it (SelectMapElementsStep.js).
Type.registerNamespace('ESRI.ADF.UI');

ESRI.ADF.UI.ToolbarConfigurator = function(element) {
    ESRI.ADF.UI.ToolbarConfigurator.initializeBase(this, [element]);
};
ESRI.ADF.UI.ToolbarConfigurator.registerClass('ESRI.ADF.UI.ToolbarConfigurator', Sys.UI.Control);

if (typeof(Sys) !== 'undefined') Sys.Application.notifyScriptLoaded();
