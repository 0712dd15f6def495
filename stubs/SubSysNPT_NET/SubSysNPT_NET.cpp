// Stand-in for SubSysNPT_NET.dll, the native measurement library of the noise profiling tool
// (007): the entry points the tool imports, keeping what it is given. The phone behind it is
// not rebuilt: it is always connected and takes FTM mode.
#include <map>
#include <string>

typedef char (*checkAbortCallBack)();
typedef void (*rssiCallBack)(int, double, double, const double*, int, double, double, const double*,
                             int, double, double, const double*, int, double, double, const double*, int);
typedef void (*errorMessageCallBack)(const char*);

static std::map<std::string, std::string> params;
static std::map<std::string, std::string> activePhones;
static rssiCallBack rssiCB;
static checkAbortCallBack checkAbortCB;
static errorMessageCallBack errorMsgCB;

extern "C" {

void NPTGUI_AddActivePhone(const char* technology, const char* hwID)
{
    activePhones[technology] = hwID;
}

void SetRssiCallback(rssiCallBack cb, checkAbortCallBack cb2, errorMessageCallBack cb3)
{
    rssiCB = cb;
    checkAbortCB = cb2;
    errorMsgCB = cb3;
}

void SetNptGuiParam(const char* name, const char* value)
{
    params[name] = value;
}

int CheckPhoneConnection()
{
    return 1;
}

unsigned char SetFTMMode()
{
    return 1;
}

int GetULChannel(int rfModeEnum, int dlChannel)
{
    return dlChannel;
}

void NPTGUI_RUN()
{
}

void Shutdown()
{
}

void SetOnlineMode()
{
}

}
