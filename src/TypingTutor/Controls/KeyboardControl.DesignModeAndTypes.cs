/*
 * Part of the keyboard user control. It registers a DesignMode flag that binds two-way by default,
 * with a change callback, applies mode-dependent settings when the control loads, and declares the
 * enums the control uses for keyboard kind, finger preview style and edge selection.
 */
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using SD = System.Drawing;
using WM=System.Windows.Media;

using TypingTutor.Utils;
using System.Speech.Synthesis;

namespace TypingTutor.Controls
{
    /// <summary>
    /// Interaction logic for KeyboardControl.xaml
    /// </summary>
    public partial class KeyboardControl : UserControl, INotifyPropertyChanged
    {
        // Summary:
        //     Identifies the DesignMode dependency property.
        //
        // Returns:
        //     The identifier for the DesignMode dependency property.
        public static readonly DependencyProperty DesignModeProperty = DependencyProperty.Register("DesignMode", typeof(bool), typeof(KeyboardControl), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnDesignModeChanged));

        /// <summary>
        /// Runs on Loaded, so mode-dependent settings are applied once the control and its
        /// XAML-defined children exist.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            SetModeProperties();
        }

        public enum KeyboardTypes
        {
            System,
            User
        }
        public enum FingerPreviewTypes
        {
            Default,
            Cartoon,
            Skeleton,
            XRay,
            Robot,
            Outline,
            None
        }

        /// <summary>
        /// Names the four edges of a rectangle, one value per side.
        /// </summary>
        public enum SizeTypes
        {
            Left,
            Top,
            Right,
            Bottom
        }
    }
}
