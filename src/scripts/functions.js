<script type="text/javascript">
jQuery(function ($) {
    $('#[CONTROLID]').cycle({
        fx: '[TRANS]',
        timeout: [SPEED],
        speed: [TRANSSPEED],
        pause: [PAUSE],
        random: [RANDOM],
        sync: [SYNC],
        slideExpr: '[SLIDEEXPR]',
        prev: '[PREV]',
        next: '[NEXT]'
    });
    [PAUSECONTROL]
});
</script>
