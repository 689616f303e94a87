example;Example Videos site plugin;1.0.0.0;http://updates.example/plugins/SiteexamplePlugin.dll;plugins\SiteexamplePlugin.dll;True
