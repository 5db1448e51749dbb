namespace AjaxControlToolkit { }
