/*
 * Pairs text shown to users with its internal form.
 */
namespace BacLink;

public struct Type_TextDisplay
{
    public string TextInternal;

    public string TextDisplay;

    /// <summary>
    /// Arguments come display first, internal second, the reverse of the field order.
    /// </summary>
    public Type_TextDisplay(string display, string @internal)
    {
        TextInternal = @internal;
        TextDisplay = display;
    }
}
