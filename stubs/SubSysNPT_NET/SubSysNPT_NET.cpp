// Stand-in for SubSysNPT_NET.dll, the native measurement library of the noise profiling tool
// (007): the entry points the tool imports, keeping what it is given. The phone behind it is
// not rebuilt: it is always connected, takes FTM mode and measures a receiver noise floor near
// -100 dBm, one reading a millisecond. Frequencies follow the channel: WLAN channels in MHz
// (2407 + 5n up to channel 14, else 5000 + 5n), other channels on a 100 kHz raster.
// A run sent the GNSS settings leaves its reference scan in C:\Talvavan\QDART\Temp\ (under
// Linux the folder C:/Talvavan/QDART/Temp of the current folder, where Mono's MONO_IOMAP finds
// it): the scan, the channel's readings as 1 kHz spectrum bins over the floor the run reported,
// as a wide-band IQ data file of 003's GNSS_Plot; a summary of the readings; and the picture of
// the scan that GNSS_Plot.exe, which the build puts beside this library, draws. The constellation
// is read off rf_mode (L5, GLO, BDS, GAL, else GPS).
#include <algorithm>
#include <chrono>
#include <cmath>
#include <cstdio>
#include <cstdlib>
#include <dlfcn.h>
#include <fstream>
#include <map>
#include <numeric>
#include <random>
#include <spawn.h>
#include <string>
#include <sys/wait.h>
#include <thread>
#include <vector>

extern char** environ;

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

// A null value (a setting the database leaves out) is kept as empty.
void SetNptGuiParam(const char* name, const char* value)
{
    params[name] = value ? value : "";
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

static int intParam(const char* name, int fallback)
{
    std::map<std::string, std::string>::iterator it = params.find(name);
    return it == params.end() || it->second.empty() ? fallback : std::atoi(it->second.c_str());
}

// "SSS(start,stop,step),SSS(...)" or a single channel number.
static std::vector<int> victimChannels()
{
    std::vector<int> channels;
    const std::string& list = params["victimChannels"];
    if (list.find("SSS") == std::string::npos)
    {
        if (!list.empty())
            channels.push_back(std::atoi(list.c_str()));
        return channels;
    }
    for (size_t at = list.find("SSS("); at != std::string::npos; at = list.find("SSS(", at + 4))
    {
        int start = 0, stop = 0, step = 1;
        std::sscanf(list.c_str() + at, "SSS(%d,%d,%d)", &start, &stop, &step);
        for (int channel = start; channel <= stop; channel += std::max(step, 1))
            channels.push_back(channel);
    }
    return channels;
}

// The value of readings that an averaging type asks for: 0 mean, 1 95th percentile, 2 max.
static double sumUp(const std::vector<double>& readings, int averagingType)
{
    std::vector<double> sorted(readings);
    std::sort(sorted.begin(), sorted.end());
    switch (averagingType)
    {
    case 1:
        return sorted[std::max((int)std::ceil(0.95 * sorted.size()), 1) - 1];
    case 2:
        return sorted.back();
    default:
        return std::accumulate(sorted.begin(), sorted.end(), 0.0) / sorted.size();
    }
}

// One chain's readings at a channel and the value the tool shows for them (mean, 95th
// percentile or max, as measAveragingType asks).
static double measure(std::vector<double>& readings, std::mt19937& noise)
{
    std::normal_distribution<double> floor(-100.0, 1.0);
    for (double& reading : readings)
        reading = floor(noise);
    return sumUp(readings, intParam("measAveragingType", 0));
}

// The folder of this library, where the build puts 003's GNSS_Plot.exe.
static std::string libraryFolder()
{
    Dl_info info;
    dladdr((void*)&libraryFolder, &info);
    std::string path = info.dli_fname;
    return path.substr(0, path.rfind('/') + 1);
}

// Writes the reference scan of a GNSS run's channel, its summary and its picture, drawn by
// GNSS_Plot (which closes itself after saving when GPS_AutoClosePlots is 1; else the run waits
// until its window is closed).
static void writeReferenceScan(int channel, double freq, const std::vector<double>& readings, double reported)
{
    const std::string& mode = params["rf_mode"];
    std::string scan, summary;
    if (mode.find("L5") != std::string::npos)
    {
        scan = "WB_IQ_GPSL5_GALE5A__0";
        summary = "GPSL5_GALE5A_0";
    }
    else
    {
        std::string constellation = "GPS";
        for (const char* name : { "GLO", "BDS", "GAL" })
            if (mode.find(name) != std::string::npos)
                constellation = name;
        scan = summary = constellation + "_" + std::to_string(constellation == "GLO" ? channel : 0);
    }
    const std::string folder = "C:/Talvavan/QDART/Temp/", dataFile = folder + scan + "_RefScan.txt", picture = folder + scan + "_RefScan";

    std::ofstream data(dataFile);
    data.setf(std::ios::fixed);
    data.precision(2);
    data << "Gen8\n9999 9999\n";
    for (size_t i = 0; i < readings.size(); i++)
        data << (int)i - (int)readings.size() / 2 << ' ' << readings[i] << ' ' << reported << '\n';
    data.close();

    std::ofstream text(folder + "Summary_WB_IQ_" + summary + "_RefScan.txt");
    text.setf(std::ios::fixed);
    text.precision(2);
    text << "Reference scan " << scan << "\nChannel " << channel << "\nFrequency " << freq << " MHz\nReadings " << readings.size()
         << "\nMean " << sumUp(readings, 0) << " dBm\n95th percentile " << sumUp(readings, 1) << " dBm\nMax " << sumUp(readings, 2) << " dBm\n";
    text.close();

    std::string plot = libraryFolder() + "GNSS_Plot.exe";
    const char* argv[] = { "mono", plot.c_str(), "-W", params["GPS_AutoClosePlots"] == "1" ? "-H" : "-V", dataFile.c_str(), picture.c_str(), nullptr };
    pid_t pid;
    if (posix_spawnp(&pid, "mono", nullptr, nullptr, (char* const*)argv, environ) == 0)
        waitpid(pid, nullptr, 0);
}

// Walks the victim channels, handing each channel's four chains to the result callback, until
// done or the tool asks to stop.
void NPTGUI_RUN()
{
    std::vector<int> channels = victimChannels();
    if (channels.empty())
    {
        errorMsgCB("No victim channels set");
        return;
    }
    int count = std::max(intParam("NumMeas", 20), 1);
    bool wlan = params["rf_mode"].find("WLAN") != std::string::npos;
    std::mt19937 noise(std::random_device{}());
    // The GNSS settings hold for the run they were sent for.
    bool gnss = params.erase("GNSS_Common") > 0;
    std::vector<std::vector<double> > raw(4, std::vector<double>(count));
    double rssi[4];
    std::this_thread::sleep_for(std::chrono::milliseconds(intParam("startDelay", 0)));
    for (int channel : channels)
    {
        if (checkAbortCB())
            break;
        double freq = wlan ? (channel <= 14 ? 2407 + 5 * channel : 5000 + 5 * channel) : channel / 10.0;
        for (int chain = 0; chain < 4; chain++)
            rssi[chain] = measure(raw[chain], noise);
        std::this_thread::sleep_for(std::chrono::milliseconds(count));
        rssiCB(channel, freq, rssi[0], raw[0].data(), channel, freq, rssi[1], raw[1].data(),
               channel, freq, rssi[2], raw[2].data(), channel, freq, rssi[3], raw[3].data(), count);
        if (gnss)
            writeReferenceScan(channel, freq, raw[0], rssi[0]);
    }
}

void Shutdown()
{
}

void SetOnlineMode()
{
}

}
