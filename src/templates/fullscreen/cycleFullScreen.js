<script type="text/javascript">
jQuery(function ($) {
    $('#[CONTROLID] .[SLIDEEXPR] a[href=""]').removeAttr('href');
    $('#[CONTROLID] .[SLIDEEXPR]').maximage({
        cycleOptions: {
            fx: '[TRANS]',
            timeout: [SPEED],
            speed: [TRANSSPEED],
            pause: [PAUSE],
            random: [RANDOM],
            sync: [SYNC],
            easing: 'easeInOutQuad',
            prev: '[PREV]',
            next: '[NEXT]'
        }
    });
    [PAUSECONTROL]
});
</script>
