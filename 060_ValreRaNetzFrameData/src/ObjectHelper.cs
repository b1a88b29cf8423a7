namespace ValreRa.NetzFrame.Data {
    public static class ObjectHelper {
        /// <summary>
        /// Object is either null or empty
        /// </summary>
        /// <param name="o">Any object</param>
        public static bool IsNullOrEmpty (object o) {
            // Any object whose ToString returns null or "" counts as empty, not only strings.
            return o == null || string.IsNullOrEmpty (o.ToString ());
        }
    }
}
