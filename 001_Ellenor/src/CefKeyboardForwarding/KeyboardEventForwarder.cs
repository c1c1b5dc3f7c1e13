using System;
using System.Runtime.CompilerServices;
using Cef3;

namespace CefKeyboardForwarding
{
    internal sealed partial class KeyboardEventForwarder : CefKeyboardHandler
    {
        /// <summary>
        /// Stored as object and cast back to the browser control when a key is forwarded.
        /// </summary>
        object hostControl;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public KeyboardEventForwarder(Ellenor.ChromeWebBrowser control)
        {
            RunInitializer();
            FaKZZ0kklByIWsctGTK(this);
            hostControl = control;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override bool OnPreKeyEvent(CefBrowser browser,CefKeyEvent keyEvent,IntPtr osEvent,out bool isKeyboardShortcut)
        {
            // Only RawKeyDown is forwarded, so each press reaches the control once, not again for
            // the Char or KeyUp events of the same key.
            if(GetEventType(keyEvent) == CefKeyEventType.RawKeyDown)
                ForwardKeyEvent(hostControl, (GetModifiers(keyEvent) & CefEventFlags.AltDown) != 0, (GetModifiers(keyEvent) & CefEventFlags.ControlDown) != 0, (GetModifiers(keyEvent) & CefEventFlags.ShiftDown) != 0, GetFocusOnEditableField(keyEvent),GetWindowsKeyCode(keyEvent) , GetCharacter(keyEvent));
            // Forwarding never consumes the event; it goes on to the base handler unchanged, so
            // the page still receives the key.
            return base.OnPreKeyEvent(browser, keyEvent, osEvent, out isKeyboardShortcut);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        static KeyboardEventForwarder() { InitializeStatics(); }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void RunInitializer() { Diagnostics.BootstrapHolder.sIf9Wh1zX3tIq(); }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static CefKeyEventType GetEventType(object keyEvent) { return ((CefKeyEvent)keyEvent).EventType; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static CefEventFlags GetModifiers(object keyEvent) { return ((CefKeyEvent)keyEvent).Modifiers; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static bool GetFocusOnEditableField(object keyEvent) { return ((CefKeyEvent)keyEvent).FocusOnEditableField; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static int GetWindowsKeyCode(object keyEvent) { return ((CefKeyEvent)keyEvent).WindowsKeyCode; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static char GetCharacter(object keyEvent) { return ((CefKeyEvent)keyEvent).Character; }

        /// <summary>
        /// The three modifier flags, focus flag, key code and character pass through in the order
        /// received.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void ForwardKeyEvent(object control,bool first,bool second,bool third,bool editableFocused,int keyCode,char character) { ((Ellenor.ChromeWebBrowser)control).FRmghM3rO(first, second, third, editableFocused, keyCode,character); }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void InitializeStatics() { Bootstrap.Bootstrap.kLjw4iIsCLsZtxc4lksN0j(); }
    }
}
