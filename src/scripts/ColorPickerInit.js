<script type="text/javascript">
    jQuery(function () {
        [CONTROLS]
    });
</script>
