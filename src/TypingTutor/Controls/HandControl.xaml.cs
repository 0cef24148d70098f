/*
 * Shows one hand, left or right, as a set of finger shapes, and lights up the fingers needed for a
 * keystroke and its modifiers. The IsRightHand dependency property picks the hand. Its change
 * callback sends every change, including ones made by bindings, through the CLR setter, which
 * swaps the two canvases and clears the highlight. Highlight takes a FingerStateArgs and always
 * clears first. It then walks Key, ModifierKey, Modifier2Key and Modifier3Key in that order and
 * makes each matching finger shape visible; only ModifierKey also gives its shape an outline. The
 * methods share state only through IsRightHand and the shapes' Visibility and StrokeThickness.
 */
using System.Windows;
using System.Windows.Controls;

namespace TypingTutor.Controls;

public partial class HandControl : UserControl
{
    /// <summary>
    /// Defaults to false, so a control that never sets it is a left hand. Since the value already
    /// starts false, setting false on a fresh control raises no change callback, and the canvases
    /// keep the visibility the markup gives them. It binds two-way by default.
    /// </summary>
    public static readonly DependencyProperty IsRightHandProperty =
        DependencyProperty.Register("IsRightHand", typeof(bool), typeof(HandControl),
            new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnIsRightHandChanged));

    /// <summary>
    /// InitializeComponent must run before IsRightHand or the highlight methods are used, because
    /// it assigns the canvas and finger shape fields they touch.
    /// </summary>
    public HandControl()
    {
        InitializeComponent();
    }

    /// <summary>
    /// Bindings and styles write through SetValue and skip this setter, which is why
    /// OnIsRightHandChanged calls it. The SetValue here then stores an equal value, which raises no
    /// second change, so the two do not loop.
    /// </summary>
    public bool IsRightHand
    {
        get => (bool)GetValue(IsRightHandProperty);
        set
        {
            SetValue(IsRightHandProperty, value);
            // Exactly one canvas is shown: false shows leftCanvas and true shows rightCanvas.
            if (!value)
            {
                leftCanvas.Visibility = Visibility.Visible;
                rightCanvas.Visibility = Visibility.Collapsed;
            }
            else
            {
                leftCanvas.Visibility = Visibility.Collapsed;
                rightCanvas.Visibility = Visibility.Visible;
            }
            // The clear runs after the swap, so it reads the new IsRightHand and resets the
            // fingers of the hand now shown.
            ClearHighlight();
        }
    }

    /// <summary>
    /// Sends each dependency-property change to the CLR setter, so the canvas swap and the clear
    /// happen however the value was set.
    /// </summary>
    private static void OnIsRightHandChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e)
    {
        // Leaves the control untouched when no new value is given.
        if (e.NewValue is null) return;
        (obj as HandControl)!.IsRightHand = (bool)e.NewValue;
    }
    /// <summary>
    /// Hides all five finger shapes and sets their outline to zero thickness, but only on the side
    /// IsRightHand selects. Shapes on the other side keep their current Visibility and
    /// StrokeThickness.
    /// </summary>
    public void ClearHighlight()
    {
        if (IsRightHand)
        {
            rightThumb.Visibility = Visibility.Hidden;
            rightThumb.StrokeThickness = 0;
            rightIndex.Visibility = Visibility.Hidden;
            rightIndex.StrokeThickness = 0;
            rightMiddle.Visibility = Visibility.Hidden;
            rightMiddle.StrokeThickness = 0;
            rightRing.Visibility = Visibility.Hidden;
            rightRing.StrokeThickness = 0;
            rightPinky.Visibility = Visibility.Hidden;
            rightPinky.StrokeThickness = 0;
        }
        else
        {
            leftThumb.Visibility = Visibility.Hidden;
            leftThumb.StrokeThickness = 0;
            leftIndex.Visibility = Visibility.Hidden;
            leftIndex.StrokeThickness = 0;
            leftMiddle.Visibility = Visibility.Hidden;
            leftMiddle.StrokeThickness = 0;
            leftRing.Visibility = Visibility.Hidden;
            leftRing.StrokeThickness = 0;
            leftPinky.Visibility = Visibility.Hidden;
            leftPinky.StrokeThickness = 0;
        }
    }

    /// <summary>
    /// Rebuilds the highlight from scratch for one keystroke. Each of the four keys in e is handled
    /// on its own and skipped when it is null or its finger is Fingers.None. Each key sets at most
    /// one shape, so up to four shapes can end up visible, and a later key never hides a shape an
    /// earlier one showed.
    /// </summary>
    public void Highlight(FingerStateArgs e)
    {
        // Without this step, shapes lit by the previous keystroke would stay visible.
        ClearHighlight();
        if (e.Key is not null && e.Key.Finger != Fingers.None)
        {
            // In right-hand mode, fingers of either hand are matched, split by whether the enum
            // name begins with "Right".
            if (IsRightHand)
            {
                // Relies on the Fingers names. A value such as RightIndex goes to the right
                // shapes. Any other name falls to the left branch and matches only if it is one of
                // the five Left values.
                if (e.Key.Finger.ToString().StartsWith("Right"))
                {
                    if (e.Key.Finger == Fingers.RightThumb) rightThumb.Visibility = Visibility.Visible;
                    else if (e.Key.Finger == Fingers.RightIndex) rightIndex.Visibility = Visibility.Visible;
                    else if (e.Key.Finger == Fingers.RightMiddle) rightMiddle.Visibility = Visibility.Visible;
                    else if (e.Key.Finger == Fingers.RightRing) rightRing.Visibility = Visibility.Visible;
                    else if (e.Key.Finger == Fingers.RightPinky) rightPinky.Visibility = Visibility.Visible;
                }
                else
                {
                    if (e.Key.Finger == Fingers.LeftThumb) leftThumb.Visibility = Visibility.Visible;
                    else if (e.Key.Finger == Fingers.LeftIndex) leftIndex.Visibility = Visibility.Visible;
                    else if (e.Key.Finger == Fingers.LeftMiddle) leftMiddle.Visibility = Visibility.Visible;
                    else if (e.Key.Finger == Fingers.LeftRing) leftRing.Visibility = Visibility.Visible;
                    else if (e.Key.Finger == Fingers.LeftPinky) leftPinky.Visibility = Visibility.Visible;
                }
            }
            else
            {
                // In left-hand mode only Left values match, so a right-hand finger such as
                // Fingers.RightIndex sets nothing.
                if (e.Key.Finger == Fingers.LeftThumb) leftThumb.Visibility = Visibility.Visible;
                else if (e.Key.Finger == Fingers.LeftIndex) leftIndex.Visibility = Visibility.Visible;
                else if (e.Key.Finger == Fingers.LeftMiddle) leftMiddle.Visibility = Visibility.Visible;
                else if (e.Key.Finger == Fingers.LeftRing) leftRing.Visibility = Visibility.Visible;
                else if (e.Key.Finger == Fingers.LeftPinky) leftPinky.Visibility = Visibility.Visible;
            }
        }
        // Uses the same routing as Key, but the matched shape also gets StrokeThickness 1, so the
        // modifier finger is outlined while Key's finger keeps the zero thickness from
        // ClearHighlight. For example, in right-hand mode, Key RightIndex with ModifierKey
        // LeftPinky leaves rightIndex visible with no outline and leftPinky visible with a
        // one-unit outline. In left-hand mode only leftPinky shows. If Key and ModifierKey share a
        // finger, that shape ends up outlined.
        if (e.ModifierKey is not null && e.ModifierKey.Finger != Fingers.None)
        {
            if (IsRightHand)
            {
                if (e.ModifierKey.Finger.ToString().StartsWith("Right"))
                {
                    // The Visible setting repeats what Key may already have set; the thickness
                    // change is what marks the modifier.
                    if (e.ModifierKey.Finger == Fingers.RightThumb) { rightThumb.Visibility = Visibility.Visible; rightThumb.StrokeThickness = 1; }
                    else if (e.ModifierKey.Finger == Fingers.RightIndex) { rightIndex.Visibility = Visibility.Visible; rightIndex.StrokeThickness = 1; }
                    else if (e.ModifierKey.Finger == Fingers.RightMiddle) { rightMiddle.Visibility = Visibility.Visible; rightMiddle.StrokeThickness = 1; }
                    else if (e.ModifierKey.Finger == Fingers.RightRing) { rightRing.Visibility = Visibility.Visible; rightRing.StrokeThickness = 1; }
                    else if (e.ModifierKey.Finger == Fingers.RightPinky) { rightPinky.Visibility = Visibility.Visible; rightPinky.StrokeThickness = 1; }
                }
                else
                {
                    if (e.ModifierKey.Finger == Fingers.LeftThumb) { leftThumb.Visibility = Visibility.Visible; leftThumb.StrokeThickness = 1; }
                    else if (e.ModifierKey.Finger == Fingers.LeftIndex) { leftIndex.Visibility = Visibility.Visible; leftIndex.StrokeThickness = 1; }
                    else if (e.ModifierKey.Finger == Fingers.LeftMiddle) { leftMiddle.Visibility = Visibility.Visible; leftMiddle.StrokeThickness = 1; }
                    else if (e.ModifierKey.Finger == Fingers.LeftRing) { leftRing.Visibility = Visibility.Visible; leftRing.StrokeThickness = 1; }
                    else if (e.ModifierKey.Finger == Fingers.LeftPinky) { leftPinky.Visibility = Visibility.Visible; leftPinky.StrokeThickness = 1; }
                }
            }
            else
            {
                if (e.ModifierKey.Finger == Fingers.LeftThumb) { leftThumb.Visibility = Visibility.Visible; leftThumb.StrokeThickness = 1; }
                else if (e.ModifierKey.Finger == Fingers.LeftIndex) { leftIndex.Visibility = Visibility.Visible; leftIndex.StrokeThickness = 1; }
                else if (e.ModifierKey.Finger == Fingers.LeftMiddle) { leftMiddle.Visibility = Visibility.Visible; leftMiddle.StrokeThickness = 1; }
                else if (e.ModifierKey.Finger == Fingers.LeftRing) { leftRing.Visibility = Visibility.Visible; leftRing.StrokeThickness = 1; }
                else if (e.ModifierKey.Finger == Fingers.LeftPinky) { leftPinky.Visibility = Visibility.Visible; leftPinky.StrokeThickness = 1; }
            }
        }
        // The second modifier key only sets visibility, like Key, so its shape has no outline
        // unless ModifierKey already outlined the same finger.
        if (e.Modifier2Key is not null && e.Modifier2Key.Finger != Fingers.None)
        {
            if (IsRightHand)
            {
                if (e.Modifier2Key.Finger.ToString().StartsWith("Right"))
                {
                    // The braces hold a single assignment; nothing here touches StrokeThickness.
                    if (e.Modifier2Key.Finger == Fingers.RightThumb) { rightThumb.Visibility = Visibility.Visible; }
                    else if (e.Modifier2Key.Finger == Fingers.RightIndex) { rightIndex.Visibility = Visibility.Visible; }
                    else if (e.Modifier2Key.Finger == Fingers.RightMiddle) { rightMiddle.Visibility = Visibility.Visible; }
                    else if (e.Modifier2Key.Finger == Fingers.RightRing) { rightRing.Visibility = Visibility.Visible; }
                    else if (e.Modifier2Key.Finger == Fingers.RightPinky) { rightPinky.Visibility = Visibility.Visible; }
                }
                else
                {
                    if (e.Modifier2Key.Finger == Fingers.LeftThumb) { leftThumb.Visibility = Visibility.Visible; }
                    else if (e.Modifier2Key.Finger == Fingers.LeftIndex) { leftIndex.Visibility = Visibility.Visible; }
                    else if (e.Modifier2Key.Finger == Fingers.LeftMiddle) { leftMiddle.Visibility = Visibility.Visible; }
                    else if (e.Modifier2Key.Finger == Fingers.LeftRing) { leftRing.Visibility = Visibility.Visible; }
                    else if (e.Modifier2Key.Finger == Fingers.LeftPinky) { leftPinky.Visibility = Visibility.Visible; }
                }
            }
            else
            {
                if (e.Modifier2Key.Finger == Fingers.LeftThumb) { leftThumb.Visibility = Visibility.Visible; }
                else if (e.Modifier2Key.Finger == Fingers.LeftIndex) { leftIndex.Visibility = Visibility.Visible; }
                else if (e.Modifier2Key.Finger == Fingers.LeftMiddle) { leftMiddle.Visibility = Visibility.Visible; }
                else if (e.Modifier2Key.Finger == Fingers.LeftRing) { leftRing.Visibility = Visibility.Visible; }
                else if (e.Modifier2Key.Finger == Fingers.LeftPinky) { leftPinky.Visibility = Visibility.Visible; }
            }
        }
        // The third modifier comes last and only ever sets Visible, so running it after the others
        // cannot undo their outlines.
        if (e.Modifier3Key is not null && e.Modifier3Key.Finger != Fingers.None)
        {
            if (IsRightHand)
            {
                if (e.Modifier3Key.Finger.ToString().StartsWith("Right"))
                {
                    if (e.Modifier3Key.Finger == Fingers.RightThumb) rightThumb.Visibility = Visibility.Visible;
                    else if (e.Modifier3Key.Finger == Fingers.RightIndex) rightIndex.Visibility = Visibility.Visible;
                    else if (e.Modifier3Key.Finger == Fingers.RightMiddle) rightMiddle.Visibility = Visibility.Visible;
                    else if (e.Modifier3Key.Finger == Fingers.RightRing) rightRing.Visibility = Visibility.Visible;
                    else if (e.Modifier3Key.Finger == Fingers.RightPinky) rightPinky.Visibility = Visibility.Visible;
                }
                else
                {
                    if (e.Modifier3Key.Finger == Fingers.LeftThumb) leftThumb.Visibility = Visibility.Visible;
                    else if (e.Modifier3Key.Finger == Fingers.LeftIndex) leftIndex.Visibility = Visibility.Visible;
                    else if (e.Modifier3Key.Finger == Fingers.LeftMiddle) leftMiddle.Visibility = Visibility.Visible;
                    else if (e.Modifier3Key.Finger == Fingers.LeftRing) leftRing.Visibility = Visibility.Visible;
                    else if (e.Modifier3Key.Finger == Fingers.LeftPinky) leftPinky.Visibility = Visibility.Visible;
                }
            }
            else
            {
                if (e.Modifier3Key.Finger == Fingers.LeftThumb) leftThumb.Visibility = Visibility.Visible;
                else if (e.Modifier3Key.Finger == Fingers.LeftIndex) leftIndex.Visibility = Visibility.Visible;
                else if (e.Modifier3Key.Finger == Fingers.LeftMiddle) leftMiddle.Visibility = Visibility.Visible;
                else if (e.Modifier3Key.Finger == Fingers.LeftRing) leftRing.Visibility = Visibility.Visible;
                else if (e.Modifier3Key.Finger == Fingers.LeftPinky) leftPinky.Visibility = Visibility.Visible;
            }
        }
    }
}
