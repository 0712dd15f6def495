using System.Windows.Controls;

namespace EvlaRix
{
    /// <summary>
    /// A text box that keeps its last line in view as text is added.
    /// </summary>
    public class TextBoxThatScrolls : TextBox
    {
        protected override void OnTextChanged(TextChangedEventArgs e)
        {
            base.OnTextChanged(e);
            ScrollToEnd();
        }
    }
}
