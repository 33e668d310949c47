// Leaving a page whose fields changed (changes.js) without saving them asks first.
window.addEventListener('beforeunload', function (e) {
    if (window.LanmetecChanged) { e.preventDefault(); e.returnValue = 'Your changes are not saved.'; return e.returnValue; }
});
