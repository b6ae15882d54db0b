/* psSlideRotator edit grid: hovering a preview icon shows the slide image its img_src attribute names. */
jQuery(function ($) {
    $('img[img_src]').hover(function () {
        var icon = $(this), offset = icon.offset();
        $('<img class="psImgPreviewPopup" alt="" />').attr('src', icon.attr('img_src'))
            .css({ top: offset.top, left: offset.left + icon.outerWidth() + 8 }).appendTo('body');
    }, function () {
        $('.psImgPreviewPopup').remove();
    });
});
