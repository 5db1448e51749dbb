// Client side of ImageFileBrowser (ImageFileBrowser.cs): a dialog listing the image files of a folder
// (directoryPath, imagesSubFolder) with a preview of the one clicked (getPreviewOfImage) and an upload
// frame (ImageUpload.aspx) that adds files (imageUploadSuccess lists them again). OK raises imageSelected
// with the file's name.
Type.registerNamespace('ESRI.ADF.UI');

ESRI.ADF.UI.ImageFileBrowser = function(element) {
    ESRI.ADF.UI.ImageFileBrowser.initializeBase(this, [element]);
    this._fileName = null;
};

ESRI.ADF.UI.ImageFileBrowser.prototype = {
    add_imageSelected: function(handler) { this.get_events().addHandler('imageSelected', handler); },

    initialize: function() {
        ESRI.ADF.UI.ImageFileBrowser.callBaseMethod(this, 'initialize');
        var ok = $get(this._btnOkID), cancel = $get(this._btnCancelID), frame = $get(this._iframeID);
        ok.onclick = null;
        $addHandler(ok, 'click', Function.createDelegate(this, function(e) {
            e.preventDefault();
            this.hide();
            var handler = this.get_events().getHandler('imageSelected');
            if (handler && this._fileName) handler(this, { fileName: this._fileName });
        }));
        $addHandler(cancel, 'click', Function.createDelegate(this, this.hide));
        if (frame) $addHandler(frame, 'load', Function.createDelegate(this, this._onUploadFrameLoad));
    },

    show: function() {
        var element = this.get_element();
        element.style.position = 'fixed';
        element.style.zIndex = 10002;
        element.style.left = '20px';
        element.style.top = '20px';
        element.style.display = '';
    },

    hide: function() {
        this.get_element().style.display = 'none';
    },

    // The upload page posts the file, which the server stores in the images folder of the wizard's web application
    // (the folder its hidden fields name); after an upload it calls UploadSuccess or UploadFailure (its head script),
    // which reach _onUploadSuccess and _onUploadFailure.
    _onUploadFrameLoad: function() {
        var doc = $get(this._iframeID).contentWindow.document;
        var folder = doc.getElementById('directoryPhysicalPath'), subFolder = doc.getElementById('imagesSubFolder');
        if (folder) folder.value = this._directoryPath;
        if (subFolder) subFolder.value = this._imagesSubFolder;
    },

    _arguments: function(eventArg, fileName) {
        return 'EventArg=' + eventArg + '&fileName=' + fileName + '&directoryPath=' + this._directoryPath +
               '&imagesSubFolder=' + this._imagesSubFolder + '&imgClientID=' + this._previewImageID;
    },

    _imageFileClicked: function(row, fileName) {
        var rows = $get(this._imagesPanelID).getElementsByTagName('tr');
        for (var i = 0; i < rows.length; i++) rows[i].className = rows[i] == row ? 'selectedItem' : '';
        this._fileName = fileName;
        this._callback(this._arguments('getPreviewOfImage', fileName));
    },

    _clearErrorMessage: function() {
        $get(this._uploadStatusID).innerHTML = '&nbsp;';
    },

    _onUploadSuccess: function(fileName) {
        this._clearErrorMessage();
        if (fileName) this._fileName = fileName;
        this._callback(this._arguments('imageUploadSuccess', fileName));
    },

    _onUploadFailure: function(message) {
        var status = $get(this._uploadStatusID);
        status.innerHTML = '';
        status.appendChild(document.createTextNode(message));
    },

    _callback: function(argument) {
        new Function('argument', 'var context=null;' + this._callbackFunctionString)(argument);
    }
};

(function(names) {
    for (var i = 0; i < names.length; i++) (function(name) {
        ESRI.ADF.UI.ImageFileBrowser.prototype['get_' + name] = function() { return this['_' + name]; };
        ESRI.ADF.UI.ImageFileBrowser.prototype['set_' + name] = function(value) { this['_' + name] = value; };
    })(names[i]);
})(['callbackFunctionString', 'btnOkID', 'btnCancelID', 'imagesPanelID', 'uploadStatusID', 'previewImageID', 'iframeID',
    'directoryPath', 'imagesSubFolder']);

ESRI.ADF.UI.ImageFileBrowser.registerClass('ESRI.ADF.UI.ImageFileBrowser', Sys.UI.Control);

if (typeof(Sys) !== 'undefined') Sys.Application.notifyScriptLoaded();
