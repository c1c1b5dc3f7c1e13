/*
 * Reports each raw key-down the embedded browser sees to the hosting ChromeWebBrowser, before the
 * browser handles the key. It passes along the Alt, Control and Shift states, whether focus is in
 * an editable field, the Windows key code and the character. The event then goes to the base
 * handler unchanged, so forwarding never consumes a key.
 */
using System;
using System.Runtime.CompilerServices;
using Cef3;

namespace CefKeyboardForwarding
{
    internal sealed partial class KeyboardEventForwarder : CefKeyboardHandler
    {
        /// <summary>
        /// The browser control that forwarded keys are raised on.
        /// </summary>
        Ellenor.ChromeWebBrowser hostControl;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public KeyboardEventForwarder(Ellenor.ChromeWebBrowser control)
        {
            RunInitializer();
            RegisterInstance(this);
            // The control is stored after the bootstrap and registration calls, so hostControl is
            // still null while those run.
            hostControl = control;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override bool OnPreKeyEvent(CefBrowser browser,CefKeyEvent keyEvent,IntPtr osEvent,out bool isKeyboardShortcut)
        {
            // Only RawKeyDown is reported, and key-up and character events skip the host entirely.
            if(keyEvent.EventType == CefKeyEventType.RawKeyDown)
                hostControl.OnBrowserKeyDown((keyEvent.Modifiers & CefEventFlags.AltDown) != 0, (keyEvent.Modifiers & CefEventFlags.ControlDown) != 0, (keyEvent.Modifiers & CefEventFlags.ShiftDown) != 0, keyEvent.FocusOnEditableField, keyEvent.WindowsKeyCode, keyEvent.Character);
            return base.OnPreKeyEvent(browser, keyEvent, osEvent, out isKeyboardShortcut);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        static KeyboardEventForwarder() { InitializeStatics(); }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void RunInitializer() { Diagnostics.BootstrapHolder.Initialize(); }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void InitializeStatics() { Bootstrap.Bootstrap.Initialize(); }
    }
}
