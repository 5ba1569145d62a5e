/*
 * Declares the TextWarningCode enum: NoText, NoPosition and UnplacedChars.
 */
namespace BelvoRo.TextRecognition {
    public enum TextWarningCode { NoText, NoPosition, UnplacedChars }
}
