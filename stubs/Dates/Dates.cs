// Stands in for the maker's `Dates` class that the Date_From_TO user control creates (`New Dates`)
// and never uses: a plain class with nothing in it.
public class Dates
{
}
