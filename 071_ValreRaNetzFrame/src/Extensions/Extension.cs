namespace ValreRa.NetzFrame.Extensions
{
    public static partial class Extension
    {
        /// <summary>
        /// Returns a copy one element shorter; an index outside the array drops nothing, so the
        /// last slot overflows and throws IndexOutOfRangeException. An empty array throws at
        /// allocation.
        /// </summary>
        public static string[] Remove(this string[] arr, long index)
        {
            // create a new, smaller string array
            string[] retVal = new string[arr.Length - 1];

            // index for this function
            // retVar index in code below
            int newIndex = 0;

            // loop through arr
            // remove the value for at index
            for (int i = 0; i < arr.Length; i++)
            {
                if (i == index)
                    continue;
                else
                    retVal[newIndex++] = arr[i];
            }

            return retVal;
        }
    }
}
