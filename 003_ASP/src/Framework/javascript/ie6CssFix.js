// cssFix(): Internet Explorer 6 knows no fixed position; there the elements that the style sheet fixes are
// placed absolutely instead. Other browsers need nothing.
function cssFix() {
    if (!/MSIE 6\./.test(navigator.userAgent)) return;
    var all = document.getElementsByTagName('*');
    for (var i = 0; i < all.length; i++)
        if (all[i].currentStyle && all[i].currentStyle.position == 'fixed') all[i].style.position = 'absolute';
}
