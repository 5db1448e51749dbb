// Client side of ZoomLevelConfigurator (ZoomLevelConfigurator.cs): its panel has only a description; the
// step shows and hides it (SelectMapElementsStep.js).
Type.registerNamespace('ESRI.ADF.UI');

ESRI.ADF.UI.ZoomLevelConfigurator = function(element) {
    ESRI.ADF.UI.ZoomLevelConfigurator.initializeBase(this, [element]);
};
ESRI.ADF.UI.ZoomLevelConfigurator.registerClass('ESRI.ADF.UI.ZoomLevelConfigurator', Sys.UI.Control);

if (typeof(Sys) !== 'undefined') Sys.Application.notifyScriptLoaded();
