/* psSlideRotator colour boxes: jQuery(box).attachColorPicker() opens a palette under the text box
   when it has the focus; clicking a colour writes it into the box as #RRGGBB. */
(function ($) {
    var steps = ['00', '33', '66', '99', 'CC', 'FF'];

    function showColour(box) {
        box.css('border-left', '16px solid ' + (/^#[0-9a-f]{6}$/i.test(box.val()) ? box.val() : 'transparent'));
    }

    $.fn.attachColorPicker = function () {
        return this.each(function () {
            var box = $(this), palette = $('<div class="psColorPicker"></div>').hide();
            $.each(steps, function (i, red) {
                $.each(steps, function (j, green) {
                    $.each(steps, function (k, blue) {
                        var colour = '#' + red + green + blue;
                        $('<span></span>').attr('title', colour).css('background-color', colour).appendTo(palette);
                    });
                });
            });
            palette.on('mousedown', 'span', function () {
                box.val($(this).attr('title'));
                showColour(box);
                palette.hide();
                return false;
            });
            box.after(palette).on('focus', function () { palette.show(); })
                .on('blur', function () { palette.hide(); })
                .on('keyup change', function () { showColour(box); });
            showColour(box);
        });
    };
})(jQuery);
