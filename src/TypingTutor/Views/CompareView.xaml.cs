using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Documents;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    /// <summary>
    /// Shows a text beside the text typed from it, with the wrong words marked. Opened empty, the
    /// user enters both texts and compares them; opened with a comparison, it shows that one.
    /// </summary>
    public partial class CompareView : Window
    {
        public CompareView()
        {
            InitializeComponent();
        }

        public CompareView(List<CompareItem> compareItems) : this()
        {
            // A finished comparison needs no input boxes.
            inputRow.Height = new GridLength(0);
            compareButton.Visibility = Visibility.Collapsed;
            ShowComparison(compareItems);
        }

        private void ShowComparison(List<CompareItem> compareItems)
        {
            sourceRichTextBox.Document = GetDocument(compareItems, true);
            typedRichTextBox.Document = GetDocument(compareItems, false);
            resultTextBlock.Text = AppUtils.GetLocalString("StrErrors", "Errors") + ": " + compareItems.Sum(i => i.ErrorCount)
                + "    " + AppUtils.GetLocalString("StrTypos", "Typos") + ": " + compareItems.Sum(i => i.Typos);
        }

        /// <summary>
        /// One paragraph a line, each line formatted by the item itself.
        /// </summary>
        private static FlowDocument GetDocument(List<CompareItem> compareItems, bool source)
        {
            var document = new FlowDocument();
            foreach (var item in compareItems)
            {
                var paragraph = new Paragraph();
                paragraph.Inlines.AddRange(source ? item.SourceFormat : item.TargetFormat);
                document.Blocks.Add(paragraph);
            }
            return document;
        }

        private void CompareButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                ShowComparison(new CompareUtils().CompareText(sourceTextBox.Text, typedTextBox.Text));
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }
    }
}
