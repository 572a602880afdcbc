namespace FluorineFx.Configuration
{
    public class FxConfiguration
    {
        /// <summary>
        /// Private so that no code outside this class can create a second settings object.
        /// </summary>
        private FxConfiguration()
        {
        }
        /// <summary>
        /// Created by the static field initializer, so the one shared instance exists before
        /// Instance is first read and every caller gets the same object; nothing here locks the
        /// setters, so concurrent writers can race.
        /// </summary>
        private static FxConfiguration instance = new FxConfiguration();
        /// <summary>
        /// Server-specific settings.
        /// </summary>
        public static FxConfiguration Instance
        {
            // Never returns null.
            get
            {
                return instance;
            }
        }
        /// <summary>
        /// Gets or sets the name of the service.
        /// </summary>
        /// <value>The name of the service.</value>
        public string ServiceName { get; set; }
        /// <summary>
        /// Gets or sets the local address.
        /// </summary>
        /// <value>The local address.</value>
        public string LocalAddress { get; set; }
        /// <summary>
        /// Gets or sets the listened port.
        /// </summary>
        /// <value>The listened port.</value>
        public int ListenedPort { get; set; }
        /// <summary>
        /// Gets or sets the name of the app adapter class.
        /// </summary>
        /// <value>The name of the app adapter class.</value>
        public string AppAdapterClass { get; set; }
        /// <summary>
        /// Gets or sets the location.
        /// </summary>
        /// <value>The location.</value>
        public string Location { get; set; }
    }
}
