namespace Utilities.Extensions
{
    public static class ExReflection
    {
        /// <summary>
        /// The value of the property named by path ("A.B" reads B of A), or null where an object
        /// on the path is null or has no such property.
        /// </summary>
        public static object GetNestedProperty(object obj, string path)
        {
            foreach (string name in path.Split('.'))
            {
                if (obj == null)
                {
                    return null;
                }

                System.Reflection.PropertyInfo property = obj.GetType().GetProperty(name);
                if (property == null)
                {
                    return null;
                }

                obj = property.GetValue(obj, null);
            }

            return obj;
        }
    }
}
