/*
 * Exposes a static method that returns a new searches_searchtext_aspx page, and a private
 * constructor keeps the factory itself from being created.
 */
namespace __ASP
{
    // Factory for creating instances of object 'ASP.searches_searchtext_aspx'
    internal class FastObjectFactory_app_web_searchtext_aspx_e2a8056c
    {

        private FastObjectFactory_app_web_searchtext_aspx_e2a8056c()
        {
        }

        public static object Create_ASP_searches_searchtext_aspx()
        {
            return new global::ASP.searches_searchtext_aspx();
        }
    }
}
