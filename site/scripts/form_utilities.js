// Submitting the page's form saves its changes, so they need no confirmation on leaving (confirm_dialog.js).
window.addEventListener('submit', function () { window.LanmetecChanged = false; }, true);
