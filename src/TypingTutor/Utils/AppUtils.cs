/*
 * Static helpers that read typed values from the running WPF application's resource dictionaries,
 * falling back to a value the caller supplies, and that parse enums, build the shared list of
 * theme choices, and report debug, version, OS and install-channel details. Each resource getter
 * queries Application.Current when it is called, so it needs a live Application, and it turns any
 * exception during lookup or cast into the fallback. Themes fills itself on first read through
 * PopulateThemes and then hands the same list to every caller. ThemeItem, MessageItem and HsvColor
 * are plain data holders used alongside these helpers.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media.Imaging;
using System.Windows.Media;
using System.Reflection;
using System.Windows.Controls;
using SWV = System.Windows.Visibility;
using System.IO;

namespace TypingTutor.Utils;

public static class AppUtils
{
    public static bool IsReload { get; set; } = false;
    public static bool IsReset { get; set; } = false;

    /// <summary>
    /// Returns the resource under key converted with ToString, or text when the key is in no
    /// dictionary (TryFindResource gives null) or the lookup throws; for example, a missing key
    /// returns text unchanged.
    /// </summary>
    public static string GetLocalString(string key, string text)
    {
        var localStr = text;
        try
        {
            var strRes = Application.Current.TryFindResource(key);
            if (strRes is not null)
                localStr = strRes.ToString();
        }
        catch
        {
            localStr = text;
        }
        return localStr;
    }
    /// <summary>
    /// The as cast means a resource of some other type under the same key is ignored and the
    /// fallback brush is returned instead of throwing.
    /// </summary>
    public static Brush GetBrush(string key, Brush brush)
    {
        Brush result = brush;
        try
        {
            var res = Application.Current.TryFindResource(key) as Brush;
            if (res is not null)
                result = res;
        }
        catch
        {
            result = brush;
        }
        return result;
    }
    /// <summary>
    /// Unlike GetBrush this is an unboxing cast, so a resource that is not a Color throws
    /// InvalidCastException, which the catch turns into the fallback color.
    /// </summary>
    public static Color GetColor(string key, Color color)
    {
        Color result = color;
        try
        {
            var res = Application.Current.TryFindResource(key);
            if (res is not null)
                result = (Color)res;
        }
        catch
        {
            result = color;
        }
        return result;
    }
    /// <summary>
    /// There is no caller fallback here: the result is null when the key is missing, the resource
    /// is not a BitmapImage or the lookup throws, so callers must check for null.
    /// </summary>
    public static BitmapImage GetBitmap(string key)
    {
        BitmapImage result = null;
        try
        {
            var res = Application.Current.TryFindResource(key) as BitmapImage;
            if (res is not null)
                result = res;
        }
        catch
        {
            result = null;
        }
        return result;
    }
    /// <summary>
    /// Matching ignores case, so ParseEnum&lt;Theme&gt;("eco", Theme.Original) yields Theme.Eco; on
    /// any parse failure, including a null value, the exception is logged and defaultValue is
    /// returned, which must be a boxed T or the cast in the catch throws.
    /// </summary>
    public static T ParseEnum<T>(string value, object defaultValue)
    {
        try
        {
            return (T)Enum.Parse(typeof(T), value, true);
        }
        catch (Exception ex)
        {
            LogUtils.Log(ex);
            return (T)defaultValue;
        }
    }

    /// <summary>
    /// Static backing list shared by every reader of Themes; it is filled only while it is empty.
    /// </summary>
    static List<ThemeItem> _themes = new List<ThemeItem>();
    public static List<ThemeItem> Themes
    {
        get
        {
            if (_themes.Count <= 0)
                PopulateThemes();
            return _themes;
        }
    }
    /// <summary>
    /// Clears and rebuilds the list in a fixed order, pairing for each theme a fixed English
    /// display name, a localized name read from a Str resource, the Theme value and an icon loaded
    /// from the assembly's pack URI. Each Str key must exist, because ToString is called directly
    /// on the lookup result with no fallback. Calling it again re-reads the localized names.
    /// </summary>
    public static void PopulateThemes()
    {
        _themes.Clear();
        var theme1 = Application.Current.TryFindResource("StrOriginal").ToString();
        var image1 = new BitmapImage(new Uri("pack://application:,,,/TypingTutor;component/Images/General/Original_32.png"));
        _themes.Add(new ThemeItem("Original Lavendar", theme1, Theme.Original, image1));

        var theme2 = Application.Current.TryFindResource("StrClassic").ToString();
        var image2 = new BitmapImage(new Uri("pack://application:,,,/TypingTutor;component/Images/General/Classic_32.png"));
        _themes.Add(new ThemeItem("Classic Dark", theme2, Theme.Classic, image2));

        var theme3 = Application.Current.TryFindResource("StrEco").ToString();
        var image3 = new BitmapImage(new Uri("pack://application:,,,/TypingTutor;component/Images/General/Eco_32.png"));
        _themes.Add(new ThemeItem("Eco Green", theme3, Theme.Eco, image3));

        var theme4 = Application.Current.TryFindResource("StrRebel").ToString();
        var image4 = new BitmapImage(new Uri("pack://application:,,,/TypingTutor;component/Images/General/Rebel_32.png"));
        _themes.Add(new ThemeItem("Rebel Red", theme4, Theme.Rebel, image4));

        var theme5 = Application.Current.TryFindResource("StrKhadi").ToString();
        var image5 = new BitmapImage(new Uri("pack://application:,,,/TypingTutor;component/Images/General/Khadi_32.png"));
        _themes.Add(new ThemeItem("Khadi Natural", theme5, Theme.Khadi, image5));

        var theme6 = Application.Current.TryFindResource("StrRetro").ToString();
        var image6 = new BitmapImage(new Uri("pack://application:,,,/TypingTutor;component/Images/General/Retro_32.png"));
        _themes.Add(new ThemeItem("Retro Gray", theme6, Theme.Retro, image6));

        var theme7 = Application.Current.TryFindResource("StrFluid").ToString();
        var image7 = new BitmapImage(new Uri("pack://application:,,,/TypingTutor;component/Images/General/Fluid_32.png"));
        _themes.Add(new ThemeItem("Fluid Blue", theme7, Theme.Fluid, image7));
    }
    /// <summary>
    /// Reports only whether a debugger is attached right now, whatever the build configuration.
    /// </summary>
    public static bool IsDebug()
    {
        return System.Diagnostics.Debugger.IsAttached;
    }
    /// <summary>
    /// Reads the version of the assembly that holds this code and returns an empty string if it
    /// cannot be read.
    /// </summary>
    public static string GetVersion()
    {
        string result = string.Empty;
        try
        {
            Assembly assembly = Assembly.GetExecutingAssembly();
            result = assembly.GetName().Version.ToString();
        }
        catch
        {
            result = string.Empty;
        }
        return result;
    }
    public static string GetOSVersion()
    {
        try
        {
            return Environment.OSVersion.ToString();
        }
        catch
        {
            return "Unknown";
        }
    }
    /// <summary>
    /// The install channel is decided solely by whether a direct.txt file exists in the application
    /// folder; its contents are never read.
    /// </summary>
    public static bool IsDirectInstall()
    {
        var path = Path.Combine(FileUtils.GetAppPath(), "direct.txt");
        if (File.Exists(path))
        {
            return true;
        }
        return false;
    }
    /// <summary>
    /// Every install without the direct.txt marker is reported as the store channel.
    /// </summary>
    public static string GetInstallation()
    {
        if (IsDirectInstall())
        {
            return "Direct";
        }
        return "Microsoft Store";
    }
    /// <summary>
    /// An indeterminate (null) IsChecked state is treated as unchecked.
    /// </summary>
    public static bool GetCheckedValue(CheckBox checkbox)
    {
        if (checkbox.IsChecked is null)
            return false;
        return checkbox.IsChecked.Value;
    }
    public static bool GetCheckedValue(RadioButton radioButton)
    {
        if (radioButton.IsChecked is null)
            return false;
        return radioButton.IsChecked.Value;
    }

    /// <summary>
    /// True only when all four sides are exactly zero; new Thickness(0) gives true, new
    /// Thickness(0, 0, 0, 1) gives false.
    /// </summary>
    public static bool IsNull(Thickness thickness)
    {
        if(thickness.Left == 0 &&
            thickness.Right == 0 &&
            thickness.Top == 0 &&
            thickness.Bottom == 0)
        {
            return true;
        }
        return false;
    }

}
/// <summary>
/// Name holds the fixed English label and NativeName the localized one, as set by PopulateThemes.
/// </summary>
public class ThemeItem
{
    public ThemeItem(string name, string nativeName, Theme theme, BitmapImage image)
    {
        Name = name;
        NativeName = nativeName;
        Theme = theme;
        Image = image;
    }

    public string Name { get; set; }
    public string NativeName { get; set; }
    public Theme Theme { get; set; }
    public BitmapImage Image { get; set; }
}

/// <summary>
/// MessageResult is not set by the constructor and stays at its enum default until a caller assigns
/// it.
/// </summary>
public class MessageItem
{
    public MessageItem(string message, MessageTypes messageType = MessageTypes.Message)
    {
        Message = message;
        MessageType = messageType;
    }

    public string Message { get; set; }
    public MessageTypes MessageType { get; set; }
    public MessageResults MessageResult { get; set; }
}

/// <summary>
/// Holds hue, saturation and value as plain fields; nothing here checks their ranges.
/// </summary>
public struct HsvColor
{
    public double H;
    public double S;
    public double V;

    public HsvColor(double h, double s, double v)
    {
        H = h;
        S = s;
        V = v;
    }
}
