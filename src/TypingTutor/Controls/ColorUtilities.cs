/*
 * Converts between RGB bytes and HSV with the standard hexcone formulas. GenerateHsvSpectrum
 * builds its hue stops by calling ConvertHsvToRgb.
 */
using System;
using System.Collections.Generic;
using System.Windows.Media;
using TypingTutor.Utils;

namespace TypingTutor.Controls
{
    /// <summary>
    /// Colour conversions for the colour picker: hue in degrees (0-360), saturation and value 0-1.
    /// </summary>
    public static class ColorUtilities
    {
        public static HsvColor ConvertRgbToHsv(byte r, byte g, byte b)
        {
            double red = r / 255.0, green = g / 255.0, blue = b / 255.0;
            double max = Math.Max(red, Math.Max(green, blue));
            double delta = max - Math.Min(red, Math.Min(green, blue));
            double h = 0;
            // A grey has delta 0, so its hue stays 0 and no division by delta happens.
            if (delta > 0)
            {
                // C#'s % keeps the sign. For r=255, g=0, b=128 this gives about -30, which the
                // step below turns into about 330.
                if (max == red)
                    h = 60 * (((green - blue) / delta) % 6);
                else if (max == green)
                    h = 60 * ((blue - red) / delta + 2);
                else
                    h = 60 * ((red - green) / delta + 4);
            }
            if (h < 0)
                h += 360;
            // Black has max 0, so its saturation is set to 0 rather than divided by zero.
            return new HsvColor(h, max == 0 ? 0 : delta / max, max);
        }

        public static Color ConvertHsvToRgb(double h, double s, double v)
        {
            // Wraps any hue into 0 to 360: -30 becomes 330 and 360 becomes 0.
            h = ((h % 360) + 360) % 360;
            double c = v * s;
            double x = c * (1 - Math.Abs((h / 60) % 2 - 1));
            double m = v - c;
            double r = 0, g = 0, b = 0;
            if (h < 60) { r = c; g = x; }
            else if (h < 120) { r = x; g = c; }
            else if (h < 180) { g = c; b = x; }
            else if (h < 240) { g = x; b = c; }
            else if (h < 300) { r = x; b = c; }
            else { r = c; b = x; }
            // For h=120, s=1, v=1: c=1, x=0 and m=0, which lands in the second branch and gives
            // (0, 255, 0).
            return Color.FromRgb((byte)Math.Round((r + m) * 255), (byte)Math.Round((g + m) * 255), (byte)Math.Round((b + m) * 255));
        }

        /// <summary>
        /// The pure hues from red round to red again, every 60 degrees (7 colours).
        /// </summary>
        public static List<Color> GenerateHsvSpectrum()
        {
            var colors = new List<Color>();
            // h=360 wraps to 0, so the last colour repeats the first red.
            for (int h = 0; h <= 360; h += 60)
                colors.Add(ConvertHsvToRgb(h, 1, 1));
            return colors;
        }
    }
}
