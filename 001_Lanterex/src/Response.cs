namespace Lanterex
{
    /// <summary>
    /// Represents a response containing the returned data
    /// </summary>
    /// <typeparam name="T">The type of the returned data</typeparam>
    public class Response<T>: BaseResponse
    {
        /// <summary>
        /// Gets or sets the raw data
        /// </summary>
        public T Result { get; set; }
    }

    /// <summary>
    /// Represents a response containing raw bytes
    /// </summary>
    public class Response : BaseResponse
    {
        /// <summary>
        /// Gets or sets a byte array containing the returned result
        /// </summary>
        public byte[] Result { get; set; }
    }
     
    /// <summary>
    /// Represents a response containing a file stream
    /// </summary>
    public class FileResponse: BaseResponse
    {
        /// <summary>
        /// Gets or sets the file name of the written result
        /// </summary>
        public string FileName { get; set; }
    }
}
