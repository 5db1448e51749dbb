// Client side of NavigationConfigurator (NavigationConfigurator.cs) and of its DisplayCharacterConfigurator
// (DisplayCharacterConfigurator.cs): the navigation control shows an image (picked in its ImageFileBrowser)
// or a character of a font (picked in the display character dialog). The choice of kind goes to the server
// (navigationDisplayTypeChanged, whose reply calls _setNavigationTypeDetails) and opens the dialog of that
// kind; its OK sends the image (displayImageChanged) or the character (displayCharacterChanged).
Type.registerNamespace('ESRI.ADF.UI');

ESRI.ADF.UI.NavigationConfigurator = function(element) {
    ESRI.ADF.UI.NavigationConfigurator.initializeBase(this, [element]);
};

ESRI.ADF.UI.NavigationConfigurator.prototype = {
    initialize: function() {
        ESRI.ADF.UI.NavigationConfigurator.callBaseMethod(this, 'initialize');
        var navigation = this._navigationInstance || this._defaultNavigationRepresentation;
        this._displayCharacter = navigation.DisplayCharacter;
        $get(this._rdoUseImageID).checked = this._usingImage;
        $get(this._rdoUseFontID).checked = !this._usingImage;
        $addHandler($get(this._rdoUseImageID), 'click', Function.createDelegate(this, function() { this._typeChanged(true); }));
        $addHandler($get(this._rdoUseFontID), 'click', Function.createDelegate(this, function() { this._typeChanged(false); }));
        $addHandler($get(this._previewImageID), 'click', Function.createDelegate(this, function() { this._openDialog($get(this._rdoUseImageID).checked); }));
        $get(this._previewImageID).style.cursor = 'pointer';
    },

    _typeChanged: function(useImage) {
        this._callback('EventArg=navigationDisplayTypeChanged&useDisplayImage=' + useImage);
        this._openDialog(useImage);
    },

    // Hooks the dialogs' choices on first use (they are created after this configurator).
    _openDialog: function(useImage) {
        var images = $find(this._imgFileBrowserID), characters = $find(this._displayCharacterConfiguratorID);
        if (!this._dialogsHooked) {
            this._dialogsHooked = true;
            images.add_imageSelected(Function.createDelegate(this, function(sender, args) {
                var folder = this._ImagesFolderName.replace(/\\/g, '/');
                this._callback('EventArg=displayImageChanged&displayImageUrl=~/' + folder + '/' + args.fileName +
                    '&directoryPath=' + this._NavigationImagesDirectoryPath + '&imagesSubFolder=' + this._ImagesFolderName + '&fileName=' + args.fileName);
            }));
            characters.add_characterSelected(Function.createDelegate(this, function(sender, character) {
                this._displayCharacter = character;
                this._callback('EventArg=displayCharacterChanged&displayCharacterAsJSON=' + Sys.Serialization.JavaScriptSerializer.serialize(character));
            }));
        }
        if (useImage) images.show();
        else characters.show(this._displayCharacter);
    },

    // Reply of navigationDisplayTypeChanged: the image in use, or the character in use.
    _setNavigationTypeDetails: function(imageUrl, fontName, characterIndex) {
        if (fontName) this._displayCharacter = { FontName: fontName, CharacterIndex: parseInt(characterIndex, 10) };
    },

    _callback: function(argument) {
        new Function('argument', 'var context=null;' + this._callbackFunctionString)(argument);
    }
};

(function(type, names) {
    for (var i = 0; i < names.length; i++) (function(name) {
        type.prototype['get_' + name] = function() { return this['_' + name]; };
        type.prototype['set_' + name] = function(value) { this['_' + name] = value; };
    })(names[i]);
})(ESRI.ADF.UI.NavigationConfigurator, ['callbackFunctionString', 'previewImageID', 'rdoUseFontID', 'rdoUseImageID', 'imgFileBrowserID',
    'displayCharacterConfiguratorID', 'hdnImageDialogBtnID', 'hdnDisplayCharacterDialogBtnID', 'navigationLabelID', 'navigationInstance',
    'defaultNavigationRepresentation', 'NavigationImagesDirectoryPath', 'ImagesFolderName', 'usingImage']);

ESRI.ADF.UI.NavigationConfigurator.registerClass('ESRI.ADF.UI.NavigationConfigurator', Sys.UI.Control);

// The display character dialog: a font and a character index, previewed by the server (getPreview); OK
// raises characterSelected with { FontName, CharacterIndex }.
ESRI.ADF.UI.DisplayCharacterConfigurator = function(element) {
    ESRI.ADF.UI.DisplayCharacterConfigurator.initializeBase(this, [element]);
};

ESRI.ADF.UI.DisplayCharacterConfigurator.prototype = {
    add_characterSelected: function(handler) { this.get_events().addHandler('characterSelected', handler); },

    initialize: function() {
        ESRI.ADF.UI.DisplayCharacterConfigurator.callBaseMethod(this, 'initialize');
        var ok = $get(this._btnOkID);
        ok.onclick = null;
        $addHandler(ok, 'click', Function.createDelegate(this, function(e) {
            e.preventDefault();
            this.hide();
            var handler = this.get_events().getHandler('characterSelected');
            if (handler) handler(this, this._character());
        }));
        $addHandler($get(this._btnCancelID), 'click', Function.createDelegate(this, this.hide));
        $addHandler($get(this._fontNamesID), 'change', Function.createDelegate(this, this._preview));
        $addHandler($get(this._characterIndexID), 'change', Function.createDelegate(this, this._preview));
    },

    _character: function() {
        return { FontName: $get(this._fontNamesID).value, CharacterIndex: parseInt($get(this._characterIndexID).value, 10) || 0 };
    },

    _preview: function() {
        var character = this._character();
        new Function('argument', 'var context=null;' + this._callbackFunctionString)(
            'EventArg=getPreview&fontName=' + character.FontName + '&characterIndex=' + character.CharacterIndex);
    },

    show: function(character) {
        if (character && character.FontName) {
            $get(this._fontNamesID).value = character.FontName;
            $get(this._characterIndexID).value = character.CharacterIndex;
        }
        var element = this.get_element();
        element.style.position = 'fixed';
        element.style.zIndex = 10002;
        element.style.left = '20px';
        element.style.top = '20px';
        element.style.display = '';
        this._preview();
    },

    hide: function() {
        this.get_element().style.display = 'none';
    }
};

(function(type, names) {
    for (var i = 0; i < names.length; i++) (function(name) {
        type.prototype['get_' + name] = function() { return this['_' + name]; };
        type.prototype['set_' + name] = function(value) { this['_' + name] = value; };
    })(names[i]);
})(ESRI.ADF.UI.DisplayCharacterConfigurator, ['callbackFunctionString', 'fontNamesID', 'characterIndexID', 'previewImageID', 'btnOkID', 'btnCancelID']);

ESRI.ADF.UI.DisplayCharacterConfigurator.registerClass('ESRI.ADF.UI.DisplayCharacterConfigurator', Sys.UI.Control);

if (typeof(Sys) !== 'undefined') Sys.Application.notifyScriptLoaded();
