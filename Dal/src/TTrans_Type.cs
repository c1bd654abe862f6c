/*
 * Names three transaction kinds: check-in, check-out and unknown.
 */
namespace Dal
{
    public enum TTrans_Type
    {
        CheckIn,CheckOut,UnknownType
    }
}
