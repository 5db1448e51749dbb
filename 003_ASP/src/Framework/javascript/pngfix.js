// pngFix(blankImageUrl): Internet Explorer 5.5 and 6 draw the transparent parts of PNG images grey; there each
// PNG image gets the blank image as its source and shows the PNG through the alpha image filter. Other
// browsers draw PNG images as they are.
function pngFix(blankImageUrl) {
    if (!/MSIE [56]\./.test(navigator.userAgent)) return;
    var images = document.getElementsByTagName('img');
    for (var i = 0; i < images.length; i++) {
        var image = images[i];
        if (!/\.png$/i.test(image.src)) continue;
        image.style.width = image.width + 'px';
        image.style.height = image.height + 'px';
        image.style.filter = "progid:DXImageTransform.Microsoft.AlphaImageLoader(src='" + image.src + "', sizingMethod='scale')";
        image.src = blankImageUrl;
    }
}
