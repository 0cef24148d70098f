/*
 * Event data naming the key involved plus up to three modifier keys, each held as a plain get/set
 * property over its own backing field.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Markup;
using System.Speech.Synthesis;

using TypingTutor.Utils;

namespace TypingTutor.Controls
{
    public class FingerStateArgs : EventArgs
    {
        private KeyControl _key;
        public KeyControl Key { get { return _key; } set { _key = value; } }

        /// <summary>
        /// The modifier slots are independent, so a later slot may be set while an earlier one
        /// stays null.
        /// </summary>
        private KeyControl _modifierKey;
        public KeyControl ModifierKey { get { return _modifierKey; } set { _modifierKey = value; } }

        private KeyControl _modifier2Key;
        public KeyControl Modifier2Key { get { return _modifier2Key; } set { _modifier2Key = value; } }

        private KeyControl _modifier3Key;
        public KeyControl Modifier3Key { get { return _modifier3Key; } set { _modifier3Key = value; } }
    }
}
