// The web application wizard (WebApplicationWizard.aspx): shows its steps one after the other in the page's
// frame; the steps reach it as parent.ApplicationBuilderWizard. Finish and Cancel go through the page's
// callback buttons, whose arguments read WebSite, TemplateDirectoryPath and LaunchApplicationInNewWindow.
var ApplicationBuilderWizard = {
    IsEditMode: false,
    WebSite: {},
    TemplateDirectoryPath: '',
    BaseURL: '',
    LaunchApplicationInNewWindow: false,
    NewWebApplication: '',
    WizardStepApplicationCaption: '',
    WizardStepLayersCaption: '',
    WizardStepTasksCaption: '',
    WizardStepLocalServersCaption: '',
    WizardStepPagePropertiesCaption: '',
    WizardStepMapElementsCaption: '',
    WizardStepSummaryCaption: '',
    // the steps in order (the order of the page's tabs) and the caption of each
    _steps: ['NewWebSiteStep', 'SelectLayersStep', 'SelectTasksStep', 'SelectMapElementsStep',
             'SelectPagePropertiesStep', 'LocalServersStep', 'SummaryStep'],
    _captions: ['WizardStepApplicationCaption', 'WizardStepLayersCaption', 'WizardStepTasksCaption', 'WizardStepMapElementsCaption',
                'WizardStepPagePropertiesCaption', 'WizardStepLocalServersCaption', 'WizardStepSummaryCaption'],
    _currentStep: null,

    // The frame the steps show in (made in the steps panel when the page has none).
    _frame: function() {
        var frame = document.getElementsByTagName('iframe')[0];
        if (!frame) {
            frame = document.createElement('iframe');
            frame.id = frame.name = 'WizardStepFrame';
            frame.frameBorder = '0';
            frame.style.cssText = 'width:100%;height:600px';
            $get('TabsPanel').appendChild(frame);
        }
        return frame;
    },

    _url: function(page) {
        return ApplicationBuilderWizard.BaseURL.replace(/^\/\//, '/') + '/' + page;
    },

    _loadStep: function(index) {
        if (index < 0 || index >= this._steps.length) return;
        if (top.ManagerApplication) {
            top.ManagerApplication.IsDisplayingModalPopup = true;
            if (!this.IsEditMode) top.ManagerApplication.SetPageTitle(this.NewWebApplication + ' - ' + this[this._captions[index]]);
        }
        this._frame().src = this._url('Wizard/' + this._steps[index] + '.aspx');
    },

    NextWizardStep: function(stepId) {
        ApplicationBuilderWizard._loadStep(ApplicationBuilderWizard._steps.indexOf(stepId) + 1);
    },

    PreviousWizardStep: function(stepId) {
        ApplicationBuilderWizard._loadStep(ApplicationBuilderWizard._steps.indexOf(stepId) - 1);
    },

    // A step has loaded: its tab becomes the active one (edit mode) and the home page takes input again.
    NotifyWizardOfLoadFinish: function(stepId) {
        this._currentStep = stepId;
        var tabs = $find('TabContainer'), index = this._steps.indexOf(stepId);
        if (tabs && tabs.get_activeTabIndex() != index) {
            this._selectingTab = true;
            tabs.set_activeTabIndex(index);
            this._selectingTab = false;
        }
        if (top.ManagerApplication) top.ManagerApplication.StopModalPopUp();
    },

    // A tab clicked (edit mode) shows its step.
    OnTabClick: function(sender) {
        if (!ApplicationBuilderWizard._selectingTab) ApplicationBuilderWizard._loadStep(sender.get_activeTabIndex());
    },

    // Finish: the server checks the application (a map service, valid tasks) before it is published.
    FinishWizard: function() {
        PageMethods.IsWebApplicationInValidState(String(Math.random()), function(status) {
            if (status == 'valid') {
                $get('btnFinishWizardCallbackButton').click();
            } else if (status == 'invalidmapresources') {
                ApplicationBuilderWizard._loadStep(1);
            } else {
                alert(status.substring(status.indexOf(':::') + 3));
                ApplicationBuilderWizard._loadStep(2);
            }
        }, function(error) {
            ClientSideMessageDisplay.OnServer_ApplicationError(error.get_message(), null);
        });
    },

    OnSuccessfulPublish: function() {
        location.href = ApplicationBuilderWizard._url('ManageWebApplications.aspx');
    },

    OnPublishFail: function(message) {
        ClientSideMessageDisplay.OnServer_ApplicationError(message, null);
    },

    CancelWizard: function() {
        $get('btnCancelWizardCallbackButton').click();
    },

    CancelWizard_OnReturn: function() {
        location.href = ApplicationBuilderWizard._url('ManageWebApplications.aspx');
    }
};

// The page's onload: the first step.
function OnWizardLoad() {
    ApplicationBuilderWizard._loadStep(0);
}
