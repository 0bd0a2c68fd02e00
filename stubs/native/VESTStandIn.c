/*
 * Stand-in for the native Windows DLLs VESTClientURIs.dll and VESTAuthorizationForClient.dll,
 * which cannot be had here. The build compiles this file into libVESTClientURIs.so and
 * libVESTAuthorizationForClient.so, where Mono finds them for the DllImports of Common.vb.
 * It holds only the entry points that the library's jobs call. Every string it returns lives in
 * a static buffer, so it stays valid after the call; the callers never free it.
 * The cloud and stand-alone back-office addresses lead to this machine, never outside.
 */
#include <stdio.h>
#include <time.h>
#include <unistd.h>

#define TEXT(s) ((s) ? (s) : "")

static char lls_uri[512], instance_uri[512], sync_uri[768], cls_uri[512], token[128];

const char *LLSClientURI(const char *server, const char *port)
{
    snprintf(lls_uri, sizeof lls_uri, "http://%s:%s/capability", TEXT(server), TEXT(port));
    return lls_uri;
}

const char *ServerInstanceURI(const char *server, const char *port)
{
    snprintf(instance_uri, sizeof instance_uri, "http://%s:%s/instance", TEXT(server), TEXT(port));
    return instance_uri;
}

const char *GetSyncURI(const char *server, const char *port, const char *instance_id)
{
    snprintf(sync_uri, sizeof sync_uri, "http://%s:%s/instances/%s/sync", TEXT(server), TEXT(port), TEXT(instance_id));
    return sync_uri;
}

const char *CLSClientURI(const char *instance_id)
{
    snprintf(cls_uri, sizeof cls_uri, "http://localhost:7070/instances/%s/capability", TEXT(instance_id));
    return cls_uri;
}

const char *SAClientURI(void)
{
    return "http://localhost:7070/standalone/capability";
}

/* The sign-in stand-in: "expiry$type$token", the expiry an hour from now in local time. */
const char *GetAuthorizationToken(const char *server, const char *port)
{
    static unsigned calls;
    time_t now = time(NULL), expiry = now + 3600;
    struct tm local;
    char when[32];

    localtime_r(&expiry, &local);
    strftime(when, sizeof when, "%Y-%m-%d %H:%M:%S", &local);
    snprintf(token, sizeof token, "%s$Bearer$%08lx%08x%08x", when, (unsigned long)now, (unsigned)getpid(), ++calls);
    return token;
}
