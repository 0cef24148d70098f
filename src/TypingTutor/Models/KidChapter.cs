/*
 * Holds one kids chapter's text and image name, and turns an image path into a Uri only when that
 * file exists.
 */
using System;
using System.IO;

namespace TypingTutor.Models
{
    public class KidChapter
    {
        public KidChapter(string? text, string? imagename = "")
        {
            Text = text;
            ImageName = imagename;
        }

        public string? Text { get; set; }

        public string? ImageName { get; set; }

        public Uri? ImageUri { get; set; }

        /// <summary>
        /// The copy carries Text and ImageName but not ImageUri.
        /// </summary>
        public KidChapter Clone()
        {
            return new KidChapter(Text, ImageName);
        }

        public Uri? GetImageUri(string imagePath)
        {
            if (!string.IsNullOrWhiteSpace(imagePath) && File.Exists(imagePath))
                return new Uri(imagePath);

            return null;
        }
    }
}
