// toJSONString(): an object's JSON text, read by the wizard's callback arguments
// (ApplicationBuilderWizard.WebSite.toJSONString()). Not enumerable, so for-in loops don't see it.
Object.defineProperty(Object.prototype, 'toJSONString', {
    value: function() { return JSON.stringify(this); },
    enumerable: false, writable: true, configurable: true
});
